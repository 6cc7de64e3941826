#!/usr/bin/env bash
# Builds the whole solution, then runs every test assembly under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build UnPrint.sln -nologo -v q -clp:ErrorsOnly
shopt -s nullglob
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
export MONO_IOMAP=all
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  (cd "$(dirname "$dll")" && xvfb-run -a mono "$runner" "$(basename "$dll")")
done

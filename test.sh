#!/usr/bin/env bash
# Builds the whole solution, then runs every test assembly under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build UnPrint.sln -nologo -v q -clp:ErrorsOnly
shopt -s nullglob
# The runner's process needs the policy that the programs' App.config sets: an OleDb finalizer
# (OleDb is not implemented on Mono) would otherwise end the process (../shared/NOTES.md).
runner=$(mktemp -d)
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* "$runner"/
sed -i 's|<runtime>|<runtime><legacyUnhandledExceptionPolicy enabled="1"/>|' "$runner/xunit.console.exe.config"
export MONO_IOMAP=all
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  (cd "$(dirname "$dll")" && timeout 1200 xvfb-run -a mono "$runner/xunit.console.exe" "$(basename "$dll")")
done

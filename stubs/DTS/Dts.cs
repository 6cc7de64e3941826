// Stand-in for SQL Server's DTS package COM library: only the members the program calls.
// A package is built and kept in memory; running a step needs the DTS runtime (SQL Server + Jet),
// which is not on this machine, so Step.Execute throws a COMException.
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace DTS
{
    public class Package2Class
    {
        public Connections Connections { get; } = new Connections();
        public Steps Steps { get; } = new Steps();
        public Tasks Tasks { get; } = new Tasks();

        public void UnInitialize()
        {
            Steps.Clear();
            Tasks.Clear();
            Connections.Clear();
        }
    }

    public class Connections : List<Connection2>
    {
        public Connection2 New(string ProviderID) => new Connection2 { ProviderID = ProviderID };
    }

    public class Connection2
    {
        public string ProviderID { get; set; }
        public OleDBProperties ConnectionProperties { get; } = new OleDBProperties();
        public string Catalog { get; set; }
        public string DataSource { get; set; }
        public string UserID { get; set; }
        public string Password { get; set; }
        public int ID { get; set; }
        public bool Reusable { get; set; }
        public void ReleaseConnection() { } // never opened here, so nothing to release
    }

    public class OleDBProperties
    {
        private readonly Dictionary<string, OleDBProperty> items = new Dictionary<string, OleDBProperty>();

        public OleDBProperty this[string Index]
        {
            get
            {
                if (!items.TryGetValue(Index, out var p)) items.Add(Index, p = new OleDBProperty { Name = Index });
                return p;
            }
        }
    }

    public class OleDBProperty
    {
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class Steps : List<Step>
    {
        public Step New() => new Step();
    }

    public class Step
    {
        public string Name { get; set; }
        public string TaskName { get; set; }
        public bool CloseConnection { get; set; }

        public void Execute()
        {
            throw new COMException("DTS step '" + Name + "' (task '" + TaskName +
                "') cannot run: the DTS runtime (SQL Server + Jet) is not available on this machine.");
        }
    }

    public class Tasks : List<Task>
    {
        public Task New(string TaskType)
        {
            switch (TaskType)
            {
                case "DTSExecuteSQLTask": return new Task(new ExecuteSQLTask());
                case "DTSDataPumpTask": return new Task(new DataPumpTask2());
                // Only these two task types can be created here; any other name throws, whereas
                // DTS itself also creates its other built-in task types, such as
                // DTSBulkInsertTask.
                default: throw new COMException("DTS task type '" + TaskType + "' is not known to this stand-in.");
            }
        }
    }

    public class Task
    {
        internal Task(CustomTask customTask) { CustomTask = customTask; }
        public CustomTask CustomTask { get; }
    }

    public class CustomTask
    {
        public string Name { get; set; }
    }

    public class ExecuteSQLTask : CustomTask
    {
        public string SQLStatement { get; set; }
        public int ConnectionID { get; set; }
    }

    public class DataPumpTask : CustomTask
    {
        public int SourceConnectionID { get; set; }
        public string SourceSQLStatement { get; set; }
        public int DestinationConnectionID { get; set; }
        public string DestinationObjectName { get; set; }
        public Transformations Transformations { get; } = new Transformations();
    }

    public class DataPumpTask2 : DataPumpTask { }

    public class Transformations : List<Transformation>
    {
        public Transformation New(string TransformServerID) => new Transformation { TransformServerID = TransformServerID };
    }

    public class Transformation
    {
        public string Name { get; set; }
        public string TransformServerID { get; set; }
    }
}

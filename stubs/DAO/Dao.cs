// Stand-in for the DAO (Jet/Access engine) COM library: only the members the programs call.
// Jet is not on this machine, so opening a database throws a COMException.
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace dao
{
    public class DBEngine
    {
        public DBEngine() { Workspaces = new Workspaces { new Workspace(this) }; }
        public string SystemDB { get; set; }
        public string DefaultUser { get; set; }
        public string DefaultPassword { get; set; }
        public Workspaces Workspaces { get; }
    }

    public class Workspaces : List<Workspace> { }

    public class Errors : List<COMException> { }

    public class Workspace
    {
        private readonly DBEngine engine;
        internal Workspace(DBEngine engine) { this.engine = engine; }
        public Errors Errors { get; } = new Errors();

        public Database OpenDatabase(string Name)
        {
            var ex = new COMException("Jet/DAO is not available on this machine: cannot open " + Name +
                " (workgroup file " + engine.SystemDB + ", user " + engine.DefaultUser + ").");
            Errors.Add(ex);
            throw ex;
        }
    }

    public class Database
    {
        private Database() { }
        public Recordset OpenRecordset(string Name) { throw new COMException("Jet/DAO is not available on this machine."); }
        public void Execute(string Query) { throw new COMException("Jet/DAO is not available on this machine."); }
        public void Close() { }
    }

    public class Recordset
    {
        private Recordset() { }
        public int RecordCount { get; private set; }
        public Fields Fields { get; } = new Fields();
        public void Close() { }
    }

    public class Fields : List<Field>
    {
        /// <summary>
        /// A name that no field has gives null in this stub, unlike DAO, which raises its "Item not
        /// found in this collection" error (3265).
        /// </summary>
        public Field this[string Name] => Find(f => f.Name == Name);
    }

    public class Field
    {
        public string Name { get; set; }
        public object Value { get; set; }
    }
}

// Stand-in for the SQL-DMO COM library: only the members the programs call.
// Connect opens (and keeps) a SqlClient connection; SqlClient's exceptions reach the caller.
using System.Data.SqlClient;

namespace SQLDMO
{
    public class SQLServer
    {
        private SqlConnection connection;

        public bool LoginSecure { get; set; }

        public void Connect(string ServerName, string Login = null, string Password = null)
        {
            var builder = new SqlConnectionStringBuilder { DataSource = ServerName };
            if (LoginSecure) builder.IntegratedSecurity = true;
            else { builder.UserID = Login ?? ""; builder.Password = Password ?? ""; }
            connection = new SqlConnection(builder.ConnectionString);
            connection.Open();
        }

        public void Close()
        {
            connection?.Close();
            connection = null;
        }
    }

    public class SQLServerClass : SQLServer { }
}

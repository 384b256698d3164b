// Stand-in for SQL Server Management Objects (SMO): the members SetupHelper's ReportingServiceHelper uses
// to run a generated T-SQL script over an open System.Data.SqlClient connection. The script is split
// into batches on "GO" lines, as SMO does, and each batch is executed in turn.
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Common
{
    public class ServerConnection
    {
        private readonly SqlConnection connection;

        public ServerConnection(SqlConnection sqlConnection)
        {
            connection = sqlConnection;
        }

        /// <summary>Runs every batch of the script; returns the rows affected in all of them.</summary>
        public int ExecuteNonQuery(string sqlCommand)
        {
            int rows = 0;
            foreach (string batch in Regex.Split(sqlCommand, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
            {
                if (batch.Trim().Length == 0)
                {
                    continue;
                }
                using (SqlCommand command = new SqlCommand(batch, connection))
                {
                    command.CommandTimeout = 0;
                    rows += System.Math.Max(0, command.ExecuteNonQuery());
                }
            }
            return rows;
        }
    }
}

namespace Microsoft.SqlServer.Management.Smo
{
    public class Server
    {
        public Server(ServerConnection serverConnection)
        {
            ConnectionContext = serverConnection;
        }

        public ServerConnection ConnectionContext { get; private set; }
    }
}

using bradavel.data;
using bradavel.data.sqlserver;
using System.Data.Common;
using System.Data.SqlClient;

namespace bradavel.users.data.entities
{
    public class clsConnection
    {
        /// <summary>
        /// Entities is a code-first context over SqlClient, so this hands back a SQL Server
        /// connection on the open clsData's server with _Database as its catalog. The brackets
        /// are stripped so "[_BRADAVEL]" becomes a plain catalog value.
        /// </summary>
        public static DbConnection GetEntityConnection(ref clsData _clsData, string _Database)
        {
            return new SqlConnection(_clsData.ReplaceFromConnectionString(((clsSQLServer)_clsData.return_ConnectionClass).return_SqlConnection.ConnectionString, "Initial Catalog", _Database.Replace("[", "").Replace("]", "")));
        }
    }
}

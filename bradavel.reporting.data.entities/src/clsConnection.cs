using bradavel.data;
using bradavel.data.enums;
using bradavel.data.mysql;
using bradavel.data.sqlserver;
using System.Data.Entity;
using System.Data.EntityClient;

namespace bradavel.reporting.data.entities
{
    public class clsConnection
    {
        public static EntityConnection GetEntityConnection(ref clsData _clsData, string _Database)
        {
            var builder = new EntityConnectionStringBuilder();

            if(_clsData.return_ConnectionType == clsEnums.ConnectionTypes.SQLServer)
            {
                builder.Provider = "System.Data.SqlClient";
                // The bracket characters are stripped so a quoted database name like "[Reports]"
                // becomes a plain catalog value in the connection string.
                builder.ProviderConnectionString = _clsData.ReplaceFromConnectionString(((clsSQLServer)_clsData.return_ConnectionClass).return_SqlConnection.ConnectionString, "Initial Catalog", _Database.Replace("[", "").Replace("]", ""));
            }
            if (_clsData.return_ConnectionType == clsEnums.ConnectionTypes.MySQL)
            {
                builder.Provider = "MySql.Data.MySqlClient";
                // Unlike the SQL Server branch, the requested database is not applied here; the
                // MySQL connection string is used unchanged.
                builder.ProviderConnectionString = ((clsMySQL)_clsData.return_ConnectionClass).return_MySqlConnection.ConnectionString;
            }
            // Set the Metadata location.
            builder.Metadata = "res://*/reporting.csdl|res://*/reporting.ssdl|res://*/reporting.msl";

            // If the connection type is neither SQLServer nor MySQL, Provider stays unset and only
            // the metadata is filled in.
            return new EntityConnection(builder.ConnectionString);
        }
    }
}

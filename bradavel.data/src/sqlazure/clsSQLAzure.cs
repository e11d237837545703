using System.Data;

using bradavel.data.sqlserver;

namespace bradavel.data.sqlazure
{
    /// <summary>
    /// SQL Azure is SQL Server reached over an encrypted connection; everything else is
    /// clsSQLServer. The catalog methods work on the database of the connection, because Azure
    /// does not switch databases within one connection.
    /// </summary>
    public class clsSQLAzure : clsSQLServer
    {
        #region "Constructors"

        public clsSQLAzure(string _Server) : base(_Server) { }
        public clsSQLAzure(string _Server, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing) : base(_Server, _WithMultipleActiveResultSets, _AsynchronousProcessing) { }
        public clsSQLAzure(string _Server, string _Database, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing) : base(_Server, _Database, _WithMultipleActiveResultSets, _AsynchronousProcessing) { }
        public clsSQLAzure(bool _ContextConnection) : base(_ContextConnection) { }
        public clsSQLAzure(string _Server, string _Username, string _Password) : base(_Server, _Username, _Password) { }
        public clsSQLAzure(string _Server, string _Username, string _Password, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing) : base(_Server, _Username, _Password, _WithMultipleActiveResultSets, _AsynchronousProcessing) { }
        public clsSQLAzure(string _Server, string _Database, string _Username, string _Password) : base(_Server, _Database, _Username, _Password) { }
        public clsSQLAzure(string _Server, string _Database, string _Username, string _Password, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing) : base(_Server, _Database, _Username, _Password, _WithMultipleActiveResultSets, _AsynchronousProcessing) { }

        #endregion

        protected override string GetConnectionString()
        {
            string _ConnectionString = base.GetConnectionString();
            return (input_ContextConnection || input_Server.Contains("=")) ? _ConnectionString : _ConnectionString + "Encrypt=True;TrustServerCertificate=False;";
        }

        public DataTable GetSQLSchemas() { return GetSQLSchemas(""); }
        public DataTable GetSQLTables() { return GetSQLTables("", null); }
        public new DataTable GetSQLTables(string _Schema) { return GetSQLTables("", _Schema); }
    }
}

using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.Collections.Generic;
using MySql.Data.MySqlClient;
using System.Runtime.InteropServices;

#region "description"
#endregion

namespace bradavel.data
{
    /// <summary>Provides one data access facade over several database connection types.</summary>
    public class clsData : IDisposable
    {
        #region "declaration"
        #region "properties"
        #region "public"
        /// <summary>
        /// Holds the provider object for the chosen type. Every method casts it according to
        /// return_ConnectionType, so the two fields must be set together. Changing one without the
        /// other makes the next cast throw InvalidCastException. It is null after the parameterless
        /// constructor, for ORACLE, and for a web service type that matched no name.
        /// </summary>
        public object return_ConnectionClass;
        /// <summary>
        /// Selects the branch and cast in every method. When no constructor branch matched, the
        /// field keeps the enum's default value, and calls follow whatever branch that value
        /// selects.
        /// </summary>
        public bradavel.data.enums.clsEnums.ConnectionTypes return_ConnectionType;
        #endregion
        #region "private"
        /// <summary>
        /// Empty strings rather than null, so the getters return "" when a constructor did not take
        /// the value. A null argument passed to a constructor is stored as null.
        /// </summary>
        private string private_Server = "";
        /// <summary>
        /// An empty string means "not set", which is the condition GetDatabase tests. The
        /// credential constructors store a bracketed name. The (type, server, database) constructor
        /// and SetDatabase store the name as given.
        /// </summary>
        private string private_Database = "";
        private string private_Username = "";
        private string private_Password = "";
        private string private_WebserviceType = "";

        private IntPtr private_IntPtrHandle;
        private bool private_Disposed = false;
        /// <summary>
        /// Disposed only on the Dispose() path, never with disposing false.
        /// </summary>
        private System.ComponentModel.Component private_Component = new System.ComponentModel.Component();
        #endregion
        #endregion

        #region "methods"
        /// <summary>
        /// The Kernel32 import ties this class to Windows.
        /// </summary>
        [DllImport("Kernel32", EntryPoint = "CloseHandle")]
        private static extern bool CloseHandle(IntPtr handle);
        #endregion

        #region "events"
        /// <summary>
        /// Both events are static. One subscription therefore receives events from every clsData
        /// instance in the AppDomain, and a handler that is never removed keeps its target
        /// referenced for the AppDomain's lifetime.
        /// </summary>
        public static event clsData_DataChanged_EventHandler DataChanged;
        public delegate void clsData_DataChanged_EventHandler();

        /// <summary>
        /// Connected carries only the server name to identify the instance. For the
        /// context-connection constructor that name is an empty string.
        /// </summary>
        public static event clsData_Connected_EventHandler Connected;
        public delegate void clsData_Connected_EventHandler(string _Server);
        #endregion
        #endregion

        #region "construction and destruction"
        /// <summary>
        /// Builds nothing: return_ConnectionClass stays null, return_ConnectionType keeps its
        /// default, and DataChanged is not raised. Both fields are public, so a caller can fill
        /// them afterwards, but they must agree or every cast throws.
        /// </summary>
        public clsData()
        {
        }
        /// <summary>Initializes a new instance for the connection type and server.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server)
        {
            // Server-only form. Only SQLServer and SQLAzure build a connection class; every other
            // type throws NotImplementedException. Database, username and password stay empty, so
            // GetDatabase returns the caller's default and the credential getters return "".
            this.private_Server = _Server;

            // These are independent if blocks, not else-if. An enum value equals at most one
            // member, so at most one block runs. A throwing branch ends construction before
            // DataChanged is raised.
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            // SQLCE throws in this form. Only constructors that take a database, and the
            // five-string credential forms, build a SQLCE connection class.
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
                throw new System.NotImplementedException();
            }

            // DataChanged fires synchronously before the constructor returns. Handlers therefore
            // run before the caller holds the new instance, and they receive no reference to it.
            // It is not raised when a branch above threw.
            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, server and database.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_Database">BO The database.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, string _Database)
        {
            // The database is stored exactly as given, without the brackets the credential
            // constructors add. GetDatabase therefore returns "Sales", not "[Sales]", for
            // instances built here.
            this.private_Server = _Server;
            this.private_Database = _Database;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _Database, "", "");
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                // SQLCE receives server and database only; no password is passed in this form.
                this.return_ConnectionClass = new bradavel.data.sqlce.clsSQLCE(_Server, _Database);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLCE;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                // SQLAzure is built from the server alone. _Database is kept in private_Database
                // but does not reach the SQLAzure class.
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                // ProxyData is built from server and database. This is the first form in which
                // ProxyData does not throw.
                this.return_ConnectionClass = new proxy.data.clsProxyData(_Server, _Database);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type and server with connection options.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_WithMultipleActiveResultSets">BO A bool value indicating whether this object is with multiple active result sets.</param>
        /// <param name="_AsynchronousProcessing">BO A bool value indicating whether this object is asynchronous processing.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
        {
            // Only the server is kept. Database and credentials stay empty.
            this.private_Server = _Server;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                // The two flags reach only the SQLServer and SQLAzure classes.
                // GetWithMultipleActiveResultSets and GetAsynchronousProcessing read them back for
                // SQLServer only.
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
                throw new System.NotImplementedException();
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, server and database with connection options.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_WithMultipleActiveResultSets">BO A bool value indicating whether this object is with multiple active result sets.</param>
        /// <param name="_AsynchronousProcessing">BO A bool value indicating whether this object is asynchronous processing.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, string _Database, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
        {
            // The database is stored exactly as given, as in the form without the two flags.
            this.private_Server = _Server;
            this.private_Database = _Database;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _Database, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            // SQLCE throws in the flag forms. Use a form without the two flags for SQLCE.
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server, _Database, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                // ProxyData takes no flags; the two bool arguments do not reach it.
                this.return_ConnectionClass = new proxy.data.clsProxyData(_Server, _Database);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type using the context connection.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_ContextConnection">BO A bool value indicating whether this object is context connection.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, bool _ContextConnection)
        {
            // Context-connection form. No server is stored, so GetServer returns "" and Connected
            // handlers receive "". SQLCE has no branch here: no class is built, nothing is thrown,
            // and return_ConnectionType keeps its default.
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_ContextConnection);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                // SQLAzure receives the same context flag as SQLServer.
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_ContextConnection);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
                throw new System.NotImplementedException();
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, server and credentials.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_Username">BO The username.</param>
        /// <param name="_Password">BO The password.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, string _Username, string _Password)
        {
            // With three strings after the type, overload resolution always picks this server,
            // username and password form. A database cannot be passed with three strings. The
            // five-string form takes server, database, username and password.
            this.private_Server = _Server;
            this.private_Username = _Username;
            this.private_Password = _Password;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            // SQLCE throws in this form.
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
                throw new System.NotImplementedException();
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, server and credentials with connection options.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_Username">BO The username.</param>
        /// <param name="_Password">BO The password.</param>
        /// <param name="_WithMultipleActiveResultSets">BO A bool value indicating whether this object is with multiple active result sets.</param>
        /// <param name="_AsynchronousProcessing">BO A bool value indicating whether this object is asynchronous processing.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, string _Username, string _Password, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
        {
            this.private_Server = _Server;
            this.private_Username = _Username;
            this.private_Password = _Password;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _Username, _Password, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server, _Username, _Password, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
                throw new System.NotImplementedException();
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, server, database and credentials.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_Username">BO The username.</param>
        /// <param name="_Password">BO The password.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, string _Database, string _Username, string _Password)
        {
            this.private_Server = _Server;
            // The name is stored in brackets after any existing brackets are removed, so "Sales",
            // "[Sales]" and "Sa]les" all become "[Sales]". The connection classes below still
            // receive the raw _Database. A null database throws NullReferenceException here,
            // before any connection class is built and before DataChanged. An empty name is stored
            // as "[]", which GetDatabase treats as set, so its default is not used for instances
            // built this way.
            this.private_Database = "[" + _Database.Replace("[", "").Replace("]", "") + "]";
            this.private_Username = _Username;
            this.private_Password = _Password;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _Database, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                // SQLCE receives the password but not the username.
                this.return_ConnectionClass = new bradavel.data.sqlce.clsSQLCE(_Server, _Database, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLCE;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server, _Database, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                // MySQL is built only by the forms that take server, database, username and
                // password together.
                this.return_ConnectionClass = new bradavel.data.mysql.clsMySQL(_Server, _Database, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
            }
            // ORACLE does not throw here. The instance is created with a null connection class,
            // and ConnectionCreate, ConnectionClose and the data methods throw
            // NotImplementedException for it later. Dispose has no ORACLE branch and closes
            // nothing.
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                // ProxyData gets the raw _Database, not the bracketed value stored above.
                this.return_ConnectionClass = new proxy.data.clsProxyData(_Server, _Database);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
            }
            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, server, database and credentials with connection options.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_Username">BO The username.</param>
        /// <param name="_Password">BO The password.</param>
        /// <param name="_WithMultipleActiveResultSets">BO A bool value indicating whether this object is with multiple active result sets.</param>
        /// <param name="_AsynchronousProcessing">BO A bool value indicating whether this object is asynchronous processing.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, string _Database, string _Username, string _Password, bool _WithMultipleActiveResultSets, bool _AsynchronousProcessing)
        {
            this.private_Server = _Server;
            // Same bracket rule as the four-credential constructor: brackets are removed, then one
            // pair is added around the whole name. The connection classes get the raw name.
            // _Database must not be null.
            this.private_Database = "[" + _Database.Replace("[", "").Replace("]", "") + "]";
            this.private_Username = _Username;
            this.private_Password = _Password;

            // The flags reach only the SQLServer and SQLAzure classes. SQLCE, MySQL and ProxyData
            // are built exactly as in the form without flags.
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _Database, _Username, _Password, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                // SQLCE again receives the password but not the username.
                this.return_ConnectionClass = new bradavel.data.sqlce.clsSQLCE(_Server, _Database, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLCE;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server, _Database, _Username, _Password, _WithMultipleActiveResultSets, _AsynchronousProcessing);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = new bradavel.data.mysql.clsMySQL(_Server, _Database, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                this.return_ConnectionClass = new proxy.data.clsProxyData(_Server, _Database);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ProxyData;
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, server with port and SID, database and credentials.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_ServerPort">BO The server port.</param>
        /// <param name="_ServerSID">BO The server sid.</param>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_Username">BO The username.</param>
        /// <param name="_Password">BO The password.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _Server, string _ServerPort, string _ServerSID, string _Database, string _Username, string _Password)
        {
            this.private_Server = _Server;
            // _Database is dereferenced before the connection type is checked, so it must be
            // non-null for every type, ORACLE included. Every type except ORACLE throws
            // NotImplementedException after these fields have already been set.
            this.private_Database = "[" + _Database.Replace("[", "").Replace("]", "") + "]";
            this.private_Username = _Username;
            this.private_Password = _Password;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                if (_Database != "")
                {
                    this.return_ConnectionClass = null;
                }
                else
                {
                    this.return_ConnectionClass = null;
                }

                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                throw new System.NotImplementedException();
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }
        /// <summary>Initializes a new instance for the connection type, web service type, server, database and credentials.</summary>
        /// <param name="_ConnectionType">BO Type of connection (bradavel.data.enums.clsEnums.ConnectionTypes).</param>
        /// <param name="_WebserviceType">Type of the _webservice.</param>
        /// <param name="_Server">BO The server.</param>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_Username">BO The username.</param>
        /// <param name="_Password">BO The password.</param>
        public clsData(bradavel.data.enums.clsEnums.ConnectionTypes _ConnectionType, string _WebserviceType, string _Server, string _Database, string _Username, string _Password)
        {
            // Web service form. Apart from the Webservice branch it matches the four-credential
            // constructor, except that SQLCE, ORACLE and ProxyData throw here. _WebserviceType is
            // read only for Webservice.
            this.private_Server = _Server;
            // Same bracket rule again. The bracketed value is what the web service calls send as
            // the database on every request, so "Sales" goes over the wire as "[Sales]".
            this.private_Database = "[" + _Database.Replace("[", "").Replace("]", "") + "]";
            this.private_Username = _Username;
            this.private_Password = _Password;

            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                this.return_ConnectionClass = new bradavel.data.sqlserver.clsSQLServer(_Server, _Database, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLServer;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                this.return_ConnectionClass = new bradavel.data.sqlazure.clsSQLAzure(_Server, _Database, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.SQLAzure;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                this.return_ConnectionClass = new bradavel.data.mysql.clsMySQL(_Server, _Database, _Username, _Password);
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.MySQL;
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                this.return_ConnectionClass = null;
                this.return_ConnectionType = enums.clsEnums.ConnectionTypes.ORACLE;
                throw new System.NotImplementedException();
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                // Compared case-sensitively with "SQLServer" and "MySQL". Any other value builds
                // nothing and leaves return_ConnectionType at its default, yet DataChanged still
                // fires. The name is kept for the overloads that take no service type.
                this.private_WebserviceType = _WebserviceType;
                if (_WebserviceType == "SQLServer")
                {
                    this.return_ConnectionClass = new webservices.bradavel._data.SQLServer.SQLServer();
                    this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                }
                if (_WebserviceType == "MySQL")
                {
                    this.return_ConnectionClass = new webservices.bradavel._data.MySQL.MySQL();
                    this.return_ConnectionType = enums.clsEnums.ConnectionTypes.Webservice;
                }
            }
            if (_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                throw new System.NotImplementedException();
            }

            if (clsData.DataChanged != null)
            {
                clsData.DataChanged();
            }
        }

        /// <summary>Releases the resources and closes the connection.</summary>
        public void Dispose()
        {
            // Dispose(true) runs before the close calls, so the component is released even if a
            // close below throws. The close calls are outside the private_Disposed guard, so every
            // call to Dispose calls ConnectionClose again. ORACLE, Webservice and ProxyData have
            // no branch and nothing is closed for them.
            this.Dispose(true);
            GC.SuppressFinalize(this);

            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ConnectionClose();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).ConnectionClose();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ConnectionClose();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ConnectionClose();
            }
        }
        /// <summary>Releases the managed and unmanaged resources.</summary>
        /// <param name="disposing">RO A bool value indicating whether this object is disposing.</param>
        protected virtual void Dispose(bool disposing)
        {
            // The guard makes the component dispose and the handle close run once, however often
            // Dispose is called.
            if (!this.private_Disposed)
            {
                // Only the public Dispose passes true. Managed members such as private_Component
                // are touched only on that path, the usual rule for the disposing flag.
                if (disposing)
                {
                    this.private_Component.Dispose();
                }

                CloseHandle(this.private_IntPtrHandle);
                this.private_IntPtrHandle = IntPtr.Zero;
            }

            this.private_Disposed = true;
        }
        #endregion

        #region "method"
        #region "function"
        /// <summary>Gets the sorted names of the connection types.</summary>
        public static List<string> GetConnectionTypes
        {
            get
            {
                // A new list is built on every read, so callers may change it without affecting
                // later reads.
                List<string> _values = new List<string>();

                string[] _enums = Enum.GetNames(typeof(bradavel.data.enums.clsEnums.ConnectionTypes));
                foreach (string _enum in _enums)
                {
                    _values.Add(_enum);
                }

                // Sorted with the default culture-aware string order, not enum order. A position
                // in this list is therefore not the enum value; map a chosen name back with
                // Enum.Parse.
                _values.Sort();

                return _values;
            }
        }
        /// <summary>Gets the username.</summary>
        public string GetUsername
        {
            get
            {
                // Empty unless a credential constructor set it.
                return this.private_Username;
            }
        }
        /// <summary>Gets the password.</summary>
        public string GetPassword
        {
            get
            {
                // Returned exactly as stored, with no masking.
                return this.private_Password;
            }
        }
        /// <summary>Gets the server.</summary>
        public string GetServer
        {
            get
            {
                return this.private_Server;
            }
        }
        /// <summary>Gets the last inserted identity.</summary>
        public int GetLastInsertedIdentity
        {
            get
            {
                // Only SQLServer, SQLCE and MySQL report the identity. SQLAzure, ProxyData and
                // unlisted types fall to the last branch and read 0, so 0 cannot tell an
                // unreported type from a real value of 0. ORACLE and Webservice throw instead.
                if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                {
                    return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).return_LastInsertedIdentity;
                }
                else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
                {
                    return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).return_LastInsertedIdentity;
                }
                else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
                {
                    return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).return_LastInsertedIdentity;
                }
                else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
                {
                    throw new System.NotImplementedException();
                }
                else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
                {
                    throw new System.NotImplementedException();
                }
                else
                {
                    return 0;
                }
            }
        }
        /// <summary>Gets whether multiple active result sets are used.</summary>
        public bool GetWithMultipleActiveResultSets
        {
            get
            {
                // Only SQLServer reports the flag. SQLAzure returns false even when it was
                // constructed with true.
                if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                {
                    return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).input_WithMultipleActiveResultSets;
                }
                else
                {
                    return false;
                }
            }
        }
        /// <summary>Gets whether asynchronous processing is used.</summary>
        public bool GetAsynchronousProcessing
        {
            get
            {
                // Same rule as the multiple-result-sets flag: SQLServer only, false for every
                // other type.
                if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                {
                    return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).input_AsynchronousProcessing;
                }
                else
                {
                    return false;
                }
            }
        }
        #endregion

        #region "sub"
        /// <summary>Creates the connection and raises the Connected event.</summary>
        public void ConnectionCreate()
        {
            // Connected is raised only after the inner ConnectionCreate returned; if that call
            // throws, no event is raised. SQLServer, SQLCE, SQLAzure and MySQL each open their own
            // connection first.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ConnectionCreate();

                if (clsData.Connected != null)
                {
                    clsData.Connected(this.GetServer);
                }
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).ConnectionCreate();

                if (clsData.Connected != null)
                {
                    clsData.Connected(this.GetServer);
                }
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ConnectionCreate();

                if (clsData.Connected != null)
                {
                    clsData.Connected(this.GetServer);
                }
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ConnectionCreate();

                if (clsData.Connected != null)
                {
                    clsData.Connected(this.GetServer);
                }
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                // ProxyData opens nothing here, yet still raises Connected. Webservice has no
                // branch, so it neither connects nor raises the event.
                if (clsData.Connected != null)
                {
                    clsData.Connected(this.GetServer);
                }
            }
        }
        /// <summary>Closes the connection.</summary>
        public void ConnectionClose()
        {
            // ProxyData and Webservice match no branch, and the call does nothing. ORACLE throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ConnectionClose();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).ConnectionClose();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ConnectionClose();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ConnectionClose();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
        }
        #endregion

        #region "function"
        /// <summary>Gets a data table for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        public System.Data.DataTable GetDataTable(string _Query)
        {
            // The else-if chain stops at the first match, and every branch returns or throws. The
            // final else therefore catches only types with no branch. ProxyData is served here,
            // but not in the transaction overloads.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataTable(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                // Every Webservice read through this overload goes to the service the instance was
                // built with, with an empty table name and schema.
                return this.GetDataTable(_Query, this.private_WebserviceType, "", "", false);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataTable(_Query);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a data table for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataTable GetDataTable(string _Query, object _SqlTransaction)
        {
            // The object is cast to SqlTransaction for SQLServer and SQLAzure, and to
            // MySqlTransaction for MySQL. A transaction from the other provider throws
            // InvalidCastException; null casts without error. A string second argument, including
            // a null literal, binds to GetDataTable(string, string) instead. SQLCE, Webservice and
            // ProxyData throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data table for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName)
        {
            // The second argument is a table name here. Any second argument of static type string
            // lands in this overload.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                // Same route as the query-only overload: Webservice goes through the service the
                // instance was built with, with an empty schema.
                return this.GetDataTable(_Query, this.private_WebserviceType, _DataTableName, "", false);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data table for the query, optionally loading the schema.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            // A bool third argument selects this overload. ProxyData forwards the flag as well.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                // The load-schema flag is forwarded, and the schema is empty.
                return this.GetDataTable(_Query, this.private_WebserviceType, _DataTableName, "", _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data table for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, object _SqlTransaction)
        {
            // A string third argument binds to the schema overload, and a bool to the load-schema
            // overload; only an object-typed or transaction-typed value reaches this one. SQLCE,
            // ORACLE, Webservice and ProxyData all throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, (MySqlTransaction)_SqlTransaction);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data table with schema for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema)
        {
            // A null literal as third argument also lands here, because string is more specific
            // than object. SQLCE has no schema overload and throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                // Webservice reads use load-schema false. This is the only difference from the
                // four-argument form below.
                return this.GetDataTable(_Query, this.private_WebserviceType, _DataTableName, _DataTableSchema, false);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data table with schema for the query, optionally loading the schema.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            // Four arguments ending in a bool select this overload. SQLCE throws, and ProxyData
            // forwards all four values.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                return this.GetDataTable(_Query, this.private_WebserviceType, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data table with schema for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _DataTableName, string _DataTableSchema, object _SqlTransaction)
        {
            // Only an object-typed or transaction-typed fourth argument reaches this overload. A
            // fourth argument of static type string binds to GetDataTable(string, string, string,
            // string), which reads the second argument as a web service type and shifts table name
            // and schema one place. A bool binds to the load-schema overload. A null literal also
            // binds to the four-string overload, because string is more specific than object.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, (MySqlTransaction)_SqlTransaction);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a copied data view for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        public System.Data.DataView GetDataViewCopy(string _Query)
        {
            // Views, copied or not, cover SQLServer, SQLCE, SQLAzure and MySQL only. ProxyData and
            // Webservice fall to the final throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataViewCopy(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataViewCopy(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataViewCopy(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataViewCopy(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a copied data view for the query within a transaction.</summary>
        /// <param name="_Query">BO Text of query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataView GetDataViewCopy(string _Query, object _SqlTransaction)
        {
            // Same cast rule as the transaction forms of GetDataTable. A string second argument
            // binds to the table-name overload instead. SQLCE throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataViewCopy(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataViewCopy(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataViewCopy(_Query, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a copied named data view for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        public System.Data.DataView GetDataViewCopy(string _Query, string _DataTableName)
        {
            // The second argument is a table name here.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a copied named data view for the query within a transaction.</summary>
        /// <param name="_Query">BO Text of query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataView GetDataViewCopy(string _Query, string _DataTableName, object _SqlTransaction)
        {
            // SQLCE throws in every transaction form.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a copied named data view with schema for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public System.Data.DataView GetDataViewCopy(string _Query, string _DataTableName, string _DataTableSchema)
        {
            // SQLCE throws here, as in every schema form of the view methods.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a copied named data view with schema for the query within a transaction.</summary>
        /// <param name="_Query">BO Text of query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataView GetDataViewCopy(string _Query, string _DataTableName, string _DataTableSchema, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataViewCopy(_Query, _DataTableName, _DataTableSchema, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a data view for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        public System.Data.DataView GetDataView(string _Query)
        {
            // Same set of types as GetDataViewCopy: ProxyData and Webservice throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataView(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataView(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataView(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataView(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a data view for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataView GetDataView(string _Query, object _SqlTransaction)
        {
            // The transaction goes through the same casts as GetDataTable. A string second
            // argument binds to GetDataView(string, string).
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataView(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataView(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataView(_Query, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data view for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        public System.Data.DataView GetDataView(string _Query, string _DataTableName)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataView(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataView(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataView(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataView(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data view for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataView GetDataView(string _Query, string _DataTableName, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data view with schema for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public System.Data.DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data view with schema for the query, optionally loading the schema.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public System.Data.DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            // The load-schema flag is forwarded only to SQLServer, SQLAzure and MySQL.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data view with schema for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataView GetDataView(string _Query, string _DataTableName, string _DataTableSchema, object _SqlTransaction)
        {
            // A string fourth argument is not possible here, because no four-string GetDataView
            // exists and the call would not compile. Pass the transaction as object.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataView(_Query, _DataTableName, _DataTableSchema, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a data set for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        public System.Data.DataSet GetDataSet(string _Query)
        {
            // Data sets support ProxyData but have no Webservice branch, unlike GetDataTable. A
            // Webservice instance falls to the final throw unless it uses the overload that takes
            // a service type.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataSet(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataSet(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataSet(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataSet(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataSet(_Query);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a data set for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataSet GetDataSet(string _Query, object _SqlTransaction)
        {
            // A string second argument binds to the data-set-name overload instead. SQLCE,
            // Webservice and ProxyData throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataSet(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataSet(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataSet(_Query, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data set for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataSetName">BO The data set name.</param>
        public System.Data.DataSet GetDataSet(string _Query, string _DataSetName)
        {
            // The second argument names the data set itself, not a table.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data set for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataSetName">BO The data set name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataSet GetDataSet(string _Query, string _DataSetName, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data set with a named table for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataSetName">BO The data set name.</param>
        /// <param name="_DataSetTableName">BO The data set table name.</param>
        public System.Data.DataSet GetDataSet(string _Query, string _DataSetName, string _DataSetTableName)
        {
            // The third argument names the table inside the data set. ProxyData is supported,
            // Webservice is not.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data set with a named table for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataSetName">BO The data set name.</param>
        /// <param name="_DataSetTableName">BO The data set table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public System.Data.DataSet GetDataSet(string _Query, string _DataSetName, string _DataSetTableName, object _SqlTransaction)
        {
            // Four arguments with an object last reach this overload. A fifth, bool argument
            // selects the web service overload instead.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column for the query.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query)
        {
            // Returns the values of one column as strings. _ColumnIndex is zero-based. An int[]
            // first argument selects the multi-column overloads, which return string arrays, and a
            // call with only a query returns DataRow lists. ProxyData has no branch and throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column for the query within a transaction.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, object _SqlTransaction)
        {
            // A string fourth argument, or a null literal, binds to the table-name overload
            // instead of this one. SQLCE throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column of a named table for the query.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName)
        {
            // The fourth argument is a table name here.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column of a named table for the query, optionally loading the schema.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            // A bool fifth argument selects this overload; an object fifth argument selects the
            // transaction form.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column of a named table for the query within a transaction.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, object _SqlTransaction)
        {
            // Needs an object-typed or transaction-typed fifth argument. A string fifth argument
            // binds to the schema overload.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column of a named table with schema for the query.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema)
        {
            // With five arguments, a string last binds here and a null literal does too.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column of a named table with schema for the query, optionally loading the schema.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of a column of a named table with schema for the query within a transaction.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<string> GetList(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, object _SqlTransaction)
        {
            // The transaction form, like the others, has no SQLCE branch.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column for the query.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query)
        {
            // Only SQLServer produces an integer list. Every other type throws, so code that must
            // also run on SQLAzure, SQLCE or MySQL has to use GetList and convert the strings
            // itself.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column for the query within a transaction.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, object _SqlTransaction)
        {
            // SQLServer only, with the same SqlTransaction cast. Every other type throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column of a named table for the query.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName)
        {
            // SQLServer only. The fourth argument is a table name.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column of a named table for the query, optionally loading the schema.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column of a named table for the query within a transaction.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column of a named table with schema for the query.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema)
        {
            // SQLServer only; all other types throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column of a named table with schema for the query, optionally loading the schema.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the integer values of a column of a named table with schema for the query within a transaction.</summary>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<int> GetListInt32(int _ColumnIndex, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetListInt32(_ColumnIndex, _Distinct, _Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns for the query.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query)
        {
            // Returns one string array per row, one element per requested index. Indexes are
            // zero-based. ProxyData and Webservice throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns for the query within a transaction.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, object _SqlTransaction)
        {
            // The transaction is cast as in the single-column form. SQLCE throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns of a named table for the query.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName)
        {
            // The single-line branches behave the same as the braced ones: the first matching type
            // returns, and unlisted types throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
                throw new System.NotImplementedException();
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
                throw new System.NotImplementedException();
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns of a named table for the query, optionally loading the schema.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
                throw new System.NotImplementedException();
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
                throw new System.NotImplementedException();
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns of a named table for the query within a transaction.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, object _SqlTransaction)
        {
            // No SQLCE branch; SQLCE reaches the final throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, (MySqlTransaction)_SqlTransaction);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
                throw new System.NotImplementedException();
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns of a named table with schema for the query.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema)
        {
            // A string fifth argument, or a null literal, binds here rather than to the
            // transaction form.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
                throw new System.NotImplementedException();
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
                throw new System.NotImplementedException();
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns of a named table with schema for the query, optionally loading the schema.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
                throw new System.NotImplementedException();
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
                throw new System.NotImplementedException();
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the values of several columns of a named table with schema for the query within a transaction.</summary>
        /// <param name="_ColumnIndexes">BO The column indexes.</param>
        /// <param name="_Distinct">BO A bool value indicating whether this object is distinct.</param>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<string[]> GetList(int[] _ColumnIndexes, bool _Distinct, string _Query, string _DataTableName, string _DataTableSchema, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_ColumnIndexes, _Distinct, _Query, _DataTableName, _DataTableSchema, (MySqlTransaction)_SqlTransaction);
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
                throw new System.NotImplementedException();
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        public List<System.Data.DataRow> GetList(string _Query)
        {
            // Returns whole rows rather than column values. ProxyData and Webservice throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<System.Data.DataRow> GetList(string _Query, object _SqlTransaction)
        {
            // A string second argument binds to the table-name overload. SQLCE throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows of a named table for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        public List<System.Data.DataRow> GetList(string _Query, string _DataTableName)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query, _DataTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows of a named table for the query, optionally loading the schema.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<System.Data.DataRow> GetList(string _Query, string _DataTableName, bool _WithDataTableLoadSchema)
        {
            // The bool form covers SQLCE as well; the transaction forms do not.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query, _DataTableName, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows of a named table for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<System.Data.DataRow> GetList(string _Query, string _DataTableName, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query, _DataTableName, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query, _DataTableName, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows of a named table with schema for the query.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public List<System.Data.DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows of a named table with schema for the query, optionally loading the schema.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public List<System.Data.DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the rows of a named table with schema for the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public List<System.Data.DataRow> GetList(string _Query, string _DataTableName, string _DataTableSchema, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetList(_Query, _DataTableName, _DataTableSchema, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Executes the query.</summary>
        /// <param name="_Query">BO The query.</param>
        public void ExecuteQuery(string _Query)
        {
            // Unlike the read methods there is no final else. A type with no branch runs nothing
            // and reports nothing.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                // Routed to the overload that takes a service type, with the service the instance
                // was built with.
                this.ExecuteQuery(_Query, this.private_WebserviceType);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
        }
        /// <summary>Executes the query within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public void ExecuteQuery(string _Query, object _SqlTransaction)
        {
            // A string second argument, or a null literal, binds to ExecuteQuery(string, string)
            // instead. ORACLE, SQLCE, Webservice and ProxyData throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ExecuteQuery(_Query, (SqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ExecuteQuery(_Query, (SqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ExecuteQuery(_Query, (MySqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData || this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE || this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Executes the statements of an SQL file.</summary>
        /// <param name="_SQLFile">BO The sql file.</param>
        public void ExecuteSQLFile(string _SQLFile)
        {
            // ProxyData has no branch and runs nothing. ORACLE and Webservice throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Executes the statements of an SQL file within a transaction.</summary>
        /// <param name="_SQLFile">BO The sql file.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public void ExecuteSQLFile(string _SQLFile, object _SqlTransaction)
        {
            // A List<string[]> second argument binds to the replacement overload instead, and so
            // does a null literal, because List<string[]> is more specific than object. ORACLE,
            // SQLCE and Webservice throw; ProxyData runs nothing here.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, (SqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, (SqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, (MySqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE || this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE || this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Executes the statements of an SQL file with text replacements.</summary>
        /// <param name="_SQLFile">BO The sql file.</param>
        /// <param name="_Replaces">BO The replaces.</param>
        public void ExecuteSQLFile(string _SQLFile, List<string[]> _Replaces)
        {
            // Each replacement entry is a string array handed through unchanged. ProxyData runs
            // nothing.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, _Replaces);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, _Replaces);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, _Replaces);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, _Replaces);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Executes the sql file operation.</summary>
        /// <param name="_SQLFile">The sql file.</param>
        /// <param name="_SqlTransaction">The sql transaction.</param>
        /// <param name="_Replaces">The replaces.</param>
        public void ExecuteSQLFile(string _SQLFile, object _SqlTransaction, List<string[]> _Replaces)
        {
            // SQLCE throws here, although ExecuteSQLFile(string, List<string[]>) accepts it.
            // Webservice throws too; ProxyData runs nothing.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, (SqlTransaction)_SqlTransaction, _Replaces);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, (SqlTransaction)_SqlTransaction, _Replaces);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ExecuteSQLFile(_SQLFile, (MySqlTransaction)_SqlTransaction, _Replaces);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE || this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Saves the data.</summary>
        /// <param name="_DataTable">The data table.</param>
        /// <param name="_DataAdapter">The data adapter.</param>
        public void SaveData(ref System.Data.DataTable _DataTable, ref object _DataAdapter)
        {
            // The adapter arrives as object and is cast to the concrete adapter type of the
            // connection type. It must be SqlDataAdapter for SQLServer and SQLAzure,
            // SqlCeDataAdapter for SQLCE and MySqlDataAdapter for MySQL, or the cast throws
            // InvalidCastException. ProxyData matches no branch and saves nothing, with no
            // exception.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                // The typed local is what gets passed by ref. If the connection class replaces the
                // adapter, the new one stays in sda and never reaches the caller's _DataAdapter.
                // Changes to the _DataTable reference do flow back, because that parameter is
                // passed through directly.
                SqlDataAdapter sda = (SqlDataAdapter)_DataAdapter;
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).SaveData(ref _DataTable, ref sda);
            }

            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                System.Data.SqlServerCe.SqlCeDataAdapter sdace = (SqlCeDataAdapter)_DataAdapter;
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).SaveData(ref _DataTable, ref sdace);
            }

            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                SqlDataAdapter sda = (SqlDataAdapter)_DataAdapter;
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).SaveData(ref _DataTable, ref sda);
            }

            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                // Same copy-then-ref step: a MySQL adapter replaced inside SaveData is not written
                // back to _DataAdapter.
                MySql.Data.MySqlClient.MySqlDataAdapter mda = (MySql.Data.MySqlClient.MySqlDataAdapter)_DataAdapter;
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).SaveData(ref _DataTable, ref mda);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Saves the data.</summary>
        /// <param name="_DataTable">The data table.</param>
        /// <param name="_Query">The query.</param>
        public void SaveData(ref System.Data.DataTable _DataTable, string _Query)
        {
            // Calling this method requires the ref keyword. A DataTable passed without ref binds
            // to SaveData(object, string) instead. ProxyData matches no branch here and saves
            // nothing; only the object overload reaches it.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).SaveData(ref _DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).SaveData(ref _DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).SaveData(ref _DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).SaveData(ref _DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Saves the data.</summary>
        /// <param name="_DataTable">The data table.</param>
        /// <param name="_Query">The query.</param>
        /// <param name="_SqlTransaction">The sql transaction.</param>
        public void SaveData(ref System.Data.DataTable _DataTable, string _Query, object _SqlTransaction)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).SaveData(ref _DataTable, _Query, (SqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).SaveData(ref _DataTable, _Query, (SqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).SaveData(ref _DataTable, _Query, (MySqlTransaction)_SqlTransaction);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Saves the data.</summary>
        /// <param name="_DataTable">The data table.</param>
        /// <param name="_Query">The query.</param>
        public void SaveData(object _DataTable, string _Query)
        {
            // A DataTable passed without ref lands here. For ProxyData the object is cast to
            // DataTable, so any other object throws InvalidCastException. The other types receive
            // the object unchanged and apply their own handling.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).SaveData(_DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).SaveData(_DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).SaveData(_DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).SaveData(_DataTable, _Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).SaveData((DataTable)_DataTable, _Query);
            }
        }
        /// <summary>Saves the data.</summary>
        /// <param name="_DataSet">The data set.</param>
        public void SaveData(ref System.Data.DataSet _DataSet)
        {
            // The data set is passed by ref. ProxyData runs nothing.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).SaveData(ref _DataSet);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).SaveData(ref _DataSet);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).SaveData(ref _DataSet);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).SaveData(ref _DataSet);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Saves the data.</summary>
        /// <param name="_ID">Identifier for the object.</param>
        /// <param name="_Value">The value.</param>
        /// <param name="_Column">The column.</param>
        /// <param name="_Database">The database.</param>
        /// <param name="_Schema">The schema.</param>
        /// <param name="_Table">The table.</param>
        public void SaveData(int _ID, object _Value, string _Column, string _Database, string _Schema, string _Table)
        {
            // Writes one value into one column, located by database, schema, table and id.
            // ProxyData runs nothing.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).SaveData(_ID, _Value, _Column, _Database, _Schema, _Table);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).SaveData(_ID, _Value, _Column, _Database, _Schema, _Table);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).SaveData(_ID, _Value, _Column, _Database, _Schema, _Table);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).SaveData(_ID, _Value, _Column, _Database, _Schema, _Table);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
        }
        /// <summary>Writes a data table to a target table.</summary>
        /// <param name="_DataTableSOURCE">The data table source.</param>
        /// <param name="_DatabaseTARGET">The database target.</param>
        /// <param name="_SchemaTARGET">The schema target.</param>
        /// <param name="_TableTARGET">The table target.</param>
        /// <param name="_WithIdentityInsert">BO A bool value indicating whether this object is with identity insert.</param>
        /// <param name="_WithDelete">BO A bool value indicating whether this object is with delete.</param>
        /// <param name="_WithDrop">BO A bool value indicating whether this object is with drop.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        /// <param name="_ExcludedColumnsForUpdate">BO The excluded column for updates.</param>
        public System.Data.DataTable WriteDataTableToSQL(System.Data.DataTable _DataTableSOURCE, string _DatabaseTARGET, string _SchemaTARGET, string _TableTARGET, bool _WithIdentityInsert, bool _WithDelete, bool _WithDrop, SqlTransaction _SqlTransaction, params string[] _ExcludedColumnsForUpdate)
        {
            // The trailing else belongs only to the ProxyData test. Every earlier branch returns
            // or throws, so the net effect is that a type with no branch gets _DataTableSOURCE
            // back unchanged. ProxyData is called without the transaction. Because _SqlTransaction
            // is typed SqlTransaction, a MySQL transaction cannot be passed here.
            // _ExcludedColumnsForUpdate is an empty array, not null, when no names follow the
            // transaction argument.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).WriteDataTableToSQL(_DataTableSOURCE, _DatabaseTARGET, _SchemaTARGET, _TableTARGET, _WithIdentityInsert, _WithDelete, _WithDrop, _SqlTransaction, _ExcludedColumnsForUpdate);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).WriteDataTableToSQL(_DataTableSOURCE, _DatabaseTARGET, _SchemaTARGET, _TableTARGET, _WithIdentityInsert, _WithDelete, _WithDrop, _SqlTransaction, _ExcludedColumnsForUpdate);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                // ProxyData receives the same target and flags but no transaction, so its writes
                // are not part of the caller's SqlTransaction.
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).WriteDataTableToSQL(_DataTableSOURCE, _DatabaseTARGET, _SchemaTARGET, _TableTARGET, _WithIdentityInsert, _WithDelete, _WithDrop, _ExcludedColumnsForUpdate);
            }
            else return _DataTableSOURCE;
        }
        /// <summary>Gets the database, or the default database when none is set.</summary>
        /// <param name="_defaultDatabase">The default database.</param>
        public string GetDatabase(string _defaultDatabase)
        {
            // Only an exactly empty field returns the default. Constructors that bracket the name
            // store at least "[]", so the default is never used for them. SetDatabase("") brings
            // the default back.
            if (this.private_Database == "")
            {
                return _defaultDatabase;
            }
            else
            {
                return this.private_Database;
            }
        }
        /// <summary>Sets the database.</summary>
        /// <param name="_Database">BO The database.</param>
        public void SetDatabase(string _Database)
        {
            // Stored as given, without the brackets the credential constructors add. The value is
            // not passed to the connection class. It changes only what GetDatabase returns and
            // what database each web service call sends.
            this.private_Database = _Database;
        }
        /// <summary>Gets a single value of the query result.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_RowIndex">BO Zero-based index of the row.</param>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        public object GetValue(string _Query, int _RowIndex, int _ColumnIndex)
        {
            // Row and column are zero-based. SQLCE and ProxyData are served here, but the
            // transaction overload has neither.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLCE)
            {
                return ((bradavel.data.sqlce.clsSQLCE)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ProxyData)
            {
                return ((bradavel.data.proxy.data.clsProxyData)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex);
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets a single value of the query result within a transaction.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_RowIndex">BO Zero-based index of the row.</param>
        /// <param name="_ColumnIndex">BO Zero-based index of the column.</param>
        /// <param name="_SqlTransaction">BO The sql transaction.</param>
        public object GetValue(string _Query, int _RowIndex, int _ColumnIndex, object _SqlTransaction)
        {
            // The transaction is cast as elsewhere. SQLCE and ProxyData fall to the final throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex, (SqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetValue(_Query, _RowIndex, _ColumnIndex, (MySqlTransaction)_SqlTransaction);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the table changed query.</summary>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_Schema">BO The schema.</param>
        /// <param name="_Table">BO The table.</param>
        public string GetTableChangedQuery(string _Database, string _Schema, string _Table)
        {
            // Only SQLServer and SQLAzure build this query. Every other type throws.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetTableChangedQuery(_Database, _Schema, _Table);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetTableChangedQuery(_Database, _Schema, _Table);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the last update of a table.</summary>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_Schema">BO The schema.</param>
        /// <param name="_Table">BO The table.</param>
        public string GetTableLastUpdate(string _Database, string _Schema, string _Table)
        {
            // SQLServer and SQLAzure only. The result is returned as a string, whatever form the
            // connection class uses.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetTableLastUpdate(_Database, _Schema, _Table);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetTableLastUpdate(_Database, _Schema, _Table);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the databases.</summary>
        public System.Data.DataTable GetDatabases()
        {
            // SQLServer and SQLAzure only. SQLCE and ProxyData reach the final throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetSQLDatabases();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetSQLDatabases();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the schemas of a database.</summary>
        /// <param name="_Database">BO The database.</param>
        public System.Data.DataTable GetSchemas(string _Database)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetSQLSchemas(_Database);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                // SQLAzure is called without _Database, so the argument has no effect for it.
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetSQLSchemas();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the tables of a database.</summary>
        /// <param name="_Database">BO The database.</param>
        public System.Data.DataTable GetTables(string _Database)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetSQLTables(_Database);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                // SQLAzure again ignores _Database.
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetSQLTables();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Gets the tables of a schema in a database.</summary>
        /// <param name="_Database">BO The database.</param>
        /// <param name="_Schema">BO The schema.</param>
        public System.Data.DataTable GetTables(string _Database, string _Schema)
        {
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetSQLTables(_Database, _Schema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                // SQLAzure receives only the schema; _Database has no effect for it.
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetSQLTables(_Schema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                throw new System.NotImplementedException();
            }
            else throw new System.NotImplementedException();
        }
        /// <summary>Replaces the value of a key in a connection string.</summary>
        /// <param name="_Input">The input.</param>
        /// <param name="_Key">The key.</param>
        /// <param name="_Value">The value.</param>
        public string ReplaceFromConnectionString(string _Input, string _Key, string _Value)
        {
            // Rebuilds the string piece by piece. Every piece whose key is the key is replaced as
            // a whole by "key=value", and every other piece is kept. Each piece is then followed
            // by ';'. The result therefore always ends in ';'. A null _Input throws
            // NullReferenceException.
            string _output = "";
            // Convert.ToChar(";") is the single character ';'. Splitting "Server=a;Database=b;"
            // gives two pieces, as empty pieces are dropped.
            string[] _inputArray = _Input.Split(new char[] { Convert.ToChar(";") }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string str in _inputArray)
            {
                string _value = "";

                // The text before '=' is compared ordinally and case-sensitively with the key, so
                // key "User" does not match "Initial Catalog=UserDb", and key "database" does not
                // match "Database=b". When several pieces have the key, each of them is replaced,
                // so duplicates stay duplicates.
                if (str.Split(Convert.ToChar("="))[0].Trim() == _Key)
                {
                    // The matched piece is rewritten with the key spelled exactly as given,
                    // whatever spelling and spacing the old piece had. _Value is inserted raw, so
                    // a ';' inside it becomes a separator in the result.
                    _value = _Key + "=" + _Value;
                }

                if (_value != "")
                {
                    // Worked example: "Server=a;Database=b;" with key "Database" and value "c"
                    // becomes "Server=a;Database=c;", and so does the input without the trailing
                    // ';'. When no piece has the key, the result is the input's pieces, each
                    // followed by ';'.
                    _output = _output + _value + ";";
                }
                else
                {
                    _output = _output + str + ";";
                }
            }

            return _output;
        }
        /// <summary>Gets a named data table with schema for the query, also through a web service.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_WebserviceType">Type of the _webservice.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _WebserviceType, string _DataTableName, string _DataTableSchema)
        {
            // Overload choice matters here. A call with four string arguments binds to this
            // method, not to the one that takes a transaction object, so the second string is read
            // as the web service type and the third and fourth as table name and schema. For the
            // direct database types the second string is never read. GetDataTable(q, "Orders",
            // "dbo", "Stock") therefore loads table "dbo" with schema "Stock", and "Orders" is
            // dropped.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                // Load-schema is always false in this overload. Use the five-argument form to pass
                // it.
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, false);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, false);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, false);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                // Server, username, password and database travel with every call and are read from
                // the fields set by the constructor. The web service constructor brackets the
                // database, so "Sales" is sent as "[Sales]" unless SetDatabase stored a different
                // value later.
                if (_WebserviceType == "SQLServer")
                {
                    return ((bradavel.data.webservices.bradavel._data.SQLServer.SQLServer)this.return_ConnectionClass).GetDataTable(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query, _DataTableName, _DataTableSchema, false);
                }
                if (_WebserviceType == "MySQL")
                {
                    return ((bradavel.data.webservices.bradavel._data.MySQL.MySQL)this.return_ConnectionClass).GetDataTable(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query, _DataTableName, _DataTableSchema, false);
                }
            }
            // Reached when the service type matches neither name, and also for types with no
            // branch above. SQLCE and ProxyData are among those, so neither can use this overload.
            throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data table with schema for the query, also through a web service, optionally loading the schema.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_WebserviceType">Type of the _webservice.</param>
        /// <param name="_DataTableName">BO The data table name.</param>
        /// <param name="_DataTableSchema">BO The data table schema.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public System.Data.DataTable GetDataTable(string _Query, string _WebserviceType, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema)
        {
            // The shorter GetDataTable overloads call this method with the instance's own service
            // type for Webservice instances. For SQLServer, SQLAzure and MySQL the service type
            // is never read and the flag goes straight to the connection class. SQLCE and
            // ProxyData fall through to the final throw.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataTable(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                if (_WebserviceType == "SQLServer")
                {
                    return ((bradavel.data.webservices.bradavel._data.SQLServer.SQLServer)this.return_ConnectionClass).GetDataTable(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
                }
                if (_WebserviceType == "MySQL")
                {
                    return ((bradavel.data.webservices.bradavel._data.MySQL.MySQL)this.return_ConnectionClass).GetDataTable(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
                }
            }
            throw new System.NotImplementedException();
        }
        /// <summary>Gets a named data set with a named table for the query, also through a web service.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_WebserviceType">Type of the _webservice.</param>
        /// <param name="_DataSetName">BO The data set name.</param>
        /// <param name="_DataSetTableName">BO The data set table name.</param>
        /// <param name="_WithDataTableLoadSchema">BO A bool value indicating whether this object is with data table load schema.</param>
        public System.Data.DataSet GetDataSet(string _Query, string _WebserviceType, string _DataSetName, string _DataSetTableName, bool _WithDataTableLoadSchema)
        {
            // Besides Webservice, only SQLServer, SQLAzure and MySQL are handled. SQLCE and
            // ProxyData fall through to the final throw, even though GetDataSet(string, string,
            // string) accepts both.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                return ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                return ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                return ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).GetDataSet(_Query, _DataSetName, _DataSetTableName);
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            else if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                if (_WebserviceType == "SQLServer")
                {
                    // The web service receives the data set and table names together with the
                    // stored server, credentials and bracketed database.
                    return ((bradavel.data.webservices.bradavel._data.SQLServer.SQLServer)this.return_ConnectionClass).GetDataSet(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query, _DataSetName, _DataSetTableName);
                }
                if (_WebserviceType == "MySQL")
                {
                    return ((bradavel.data.webservices.bradavel._data.MySQL.MySQL)this.return_ConnectionClass).GetDataSet(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query, _DataSetName, _DataSetTableName);
                }
            }
            throw new System.NotImplementedException();
        }
        /// <summary>Executes the query, also through a web service.</summary>
        /// <param name="_Query">BO The query.</param>
        /// <param name="_WebserviceType">Type of the _webservice.</param>
        public void ExecuteQuery(string _Query, string _WebserviceType)
        {
            // A second argument of static type string binds here rather than to
            // ExecuteQuery(string, object), and so does a null literal. To reach the transaction
            // overload, the transaction must be held in an object-typed or transaction-typed
            // value. For the direct database types the service type is never read and the query
            // runs without a transaction. SQLCE and ProxyData match no branch, so nothing runs and
            // nothing is reported.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLServer)
            {
                ((bradavel.data.sqlserver.clsSQLServer)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.SQLAzure)
            {
                ((bradavel.data.sqlazure.clsSQLAzure)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.MySQL)
            {
                ((bradavel.data.mysql.clsMySQL)this.return_ConnectionClass).ExecuteQuery(_Query);
            }
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.ORACLE)
            {
                throw new System.NotImplementedException();
            }
            // The service type must equal "SQLServer" or "MySQL" exactly, including case. Any
            // other value makes the call do nothing, with no exception. It must also name the same
            // service class the constructor built, because the cast below throws
            // InvalidCastException when the instance holds the other one. ExecuteQuery(string)
            // passes the name the instance was built with.
            if (this.return_ConnectionType == enums.clsEnums.ConnectionTypes.Webservice)
            {
                if (_WebserviceType == "SQLServer")
                {
                    ((bradavel.data.webservices.bradavel._data.SQLServer.SQLServer)this.return_ConnectionClass).ExecuteQuery(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query);
                }
                if (_WebserviceType == "MySQL")
                {
                    ((bradavel.data.webservices.bradavel._data.MySQL.MySQL)this.return_ConnectionClass).ExecuteQuery(this.private_Server, this.private_Username, this.private_Password, this.private_Database, _Query);
                }
            }
        }
        #endregion
        #endregion
    }
}

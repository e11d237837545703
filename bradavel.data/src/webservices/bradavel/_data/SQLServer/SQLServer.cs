namespace bradavel.data.webservices.bradavel._data.SQLServer {
    using System.Configuration;
    using System.Data;
    using System.Web.Services;
    using System.Web.Services.Protocols;

    /// <summary>
    /// Client of the SQLServer data web service: the calls clsData makes. The address is the appSettings
    /// key "bradavel.data.webservices.bradavel._data.SQLServer.SQLServer" of the program's .config file
    /// (src/proxy/app.config holds it); static_URL may also be set before the first call.
    /// </summary>
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="SQLServerSoap", Namespace="bradavel#data/webservices/bradavel._data.SQLServer")]
    public partial class SQLServer : SoapHttpClientProtocol {

        // Read from the file itself: under Mono, once System.Web.Services has run,
        // ConfigurationManager.AppSettings no longer reads the program's file.
        public static string static_URL = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings["bradavel.data.webservices.bradavel._data.SQLServer.SQLServer"]?.Value;

        public SQLServer() {
            this.Url = static_URL;
        }

        [SoapDocumentMethodAttribute("bradavel#data/webservices/bradavel._data.SQLServer/GetDataTable", RequestNamespace="bradavel#data/webservices/bradavel._data.SQLServer", ResponseNamespace="bradavel#data/webservices/bradavel._data.SQLServer", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public DataTable GetDataTable(string _Server, string _Username, string _Password, string _Database, string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) {
            object[] results = this.Invoke("GetDataTable", new object[] { _Server, _Username, _Password, _Database, _Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema });
            return ((DataTable)(results[0]));
        }

        [SoapDocumentMethodAttribute("bradavel#data/webservices/bradavel._data.SQLServer/GetDataSet", RequestNamespace="bradavel#data/webservices/bradavel._data.SQLServer", ResponseNamespace="bradavel#data/webservices/bradavel._data.SQLServer", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public DataSet GetDataSet(string _Server, string _Username, string _Password, string _Database, string _Query, string _DataSetName, string _DataSetTableName) {
            object[] results = this.Invoke("GetDataSet", new object[] { _Server, _Username, _Password, _Database, _Query, _DataSetName, _DataSetTableName });
            return ((DataSet)(results[0]));
        }

        [SoapDocumentMethodAttribute("bradavel#data/webservices/bradavel._data.SQLServer/ExecuteQuery", RequestNamespace="bradavel#data/webservices/bradavel._data.SQLServer", ResponseNamespace="bradavel#data/webservices/bradavel._data.SQLServer", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public void ExecuteQuery(string _Server, string _Username, string _Password, string _Database, string _Query) {
            this.Invoke("ExecuteQuery", new object[] { _Server, _Username, _Password, _Database, _Query });
        }
    }
}

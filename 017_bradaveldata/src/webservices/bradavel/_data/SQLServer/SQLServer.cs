namespace bradavel.data.webservices.bradavel._data.SQLServer {
    using System.Data;
    using System.Web.Services;
    using System.Web.Services.Protocols;

    /// <summary>
    /// Client of the SQLServer data web service: the calls clsData makes. The endpoint (Url) is set
    /// by the caller.
    /// </summary>
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="SQLServerSoap", Namespace="bradavel#data/webservices/bradavel._data.SQLServer")]
    public partial class SQLServer : SoapHttpClientProtocol {

        public SQLServer() {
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

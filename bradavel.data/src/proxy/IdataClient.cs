namespace bradavel.data.proxy {
    using System.Data;
    using System.Diagnostics;
    using System.ServiceModel;
    using System.CodeDom.Compiler;
    using bradavel.data;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class IdataClient : System.ServiceModel.ClientBase<Idata>, Idata {
        
        // The binding is built here and the address read from the program's .config file anew each
        // time (clsProxyData sets it there just before): Mono's ConfigurationManager neither reads a
        // changed section again nor, once System.Web.Services has run, the program's file at all.
        public IdataClient() : 
                base(new System.ServiceModel.BasicHttpBinding() { MaxReceivedMessageSize = int.MaxValue, ReaderQuotas = System.Xml.XmlDictionaryReaderQuotas.Max }, ConfiguredAddress()) {
        }
        
        private static System.ServiceModel.EndpointAddress ConfiguredAddress() {
            System.Configuration.Configuration configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None);
            foreach (System.ServiceModel.Configuration.ChannelEndpointElement endpoint in System.ServiceModel.Configuration.ServiceModelSectionGroup.GetSectionGroup(configuration).Client.Endpoints) {
                if (endpoint.Contract == "proxy.Idata") {
                    return new System.ServiceModel.EndpointAddress(endpoint.Address);
                }
            }
            throw new System.InvalidOperationException("The .config file holds no endpoint for the contract proxy.Idata.");
        }
        
        public IdataClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public IdataClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public IdataClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public IdataClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public void Initialize(clsEnumsConnectionTypes _ConnectionType, string _Server, string _Database, string _Username, string _Password) {
            base.Channel.Initialize(_ConnectionType, _Server, _Database, _Username, _Password);
        }
        
        public System.Data.DataTable GetDataTable_Query(string _Query) {
            return base.Channel.GetDataTable_Query(_Query);
        }
        
        public System.Data.DataTable GetDataTable_Query_DataTableName(string _Query, string _DataTableName) {
            return base.Channel.GetDataTable_Query_DataTableName(_Query, _DataTableName);
        }
        
        public System.Data.DataTable GetDataTable_Query_DataTableName_WithDataTableLoadSchema(string _Query, string _DataTableName, bool _WithDataTableLoadSchema) {
            return base.Channel.GetDataTable_Query_DataTableName_WithDataTableLoadSchema(_Query, _DataTableName, _WithDataTableLoadSchema);
        }
        
        public System.Data.DataTable GetDataTable_Query_DataTableName_DataTableSchema(string _Query, string _DataTableName, string _DataTableSchema) {
            return base.Channel.GetDataTable_Query_DataTableName_DataTableSchema(_Query, _DataTableName, _DataTableSchema);
        }
        
        public System.Data.DataTable GetDataTable_Query_DataTableName_DataTableSchema_WithDataTableLoadSchema(string _Query, string _DataTableName, string _DataTableSchema, bool _WithDataTableLoadSchema) {
            return base.Channel.GetDataTable_Query_DataTableName_DataTableSchema_WithDataTableLoadSchema(_Query, _DataTableName, _DataTableSchema, _WithDataTableLoadSchema);
        }
        
        public System.Data.DataSet GetDataSet_Query(string _Query) {
            return base.Channel.GetDataSet_Query(_Query);
        }
        
        public System.Data.DataSet GetDataSet_Query_DataSetName(string _Query, string _DataSetName) {
            return base.Channel.GetDataSet_Query_DataSetName(_Query, _DataSetName);
        }
        
        public System.Data.DataSet GetDataSet_Query_DataSetName_DataTableName(string _Query, string _DataSetName, string _DataTableName) {
            return base.Channel.GetDataSet_Query_DataSetName_DataTableName(_Query, _DataSetName, _DataTableName);
        }
        
        public object GetValue_Query_RowIndex_ColumnIndex(string _Query, int _RowIndex, int _ColumnIndex) {
            return base.Channel.GetValue_Query_RowIndex_ColumnIndex(_Query, _RowIndex, _ColumnIndex);
        }
        
        public void ExecuteQuery_Query(string _Query) {
            base.Channel.ExecuteQuery_Query(_Query);
        }
        
        public void SaveData_DataTable_Query(System.Data.DataTable _DataTable, string _Query) {
            base.Channel.SaveData_DataTable_Query(_DataTable, _Query);
        }
        
        public System.Data.DataTable WriteDataTableToSQL(System.Data.DataTable _DataTableSOURCE, string _DatabaseTARGET, string _SchemaTARGET, string _TableTARGET, bool _WithIdentityInsert, bool _WithDelete, bool _WithDrop, string[] _ExcludedColumnsForUpdate) {
            return base.Channel.WriteDataTableToSQL(_DataTableSOURCE, _DatabaseTARGET, _SchemaTARGET, _TableTARGET, _WithIdentityInsert, _WithDelete, _WithDrop, _ExcludedColumnsForUpdate);
        }
    }
}

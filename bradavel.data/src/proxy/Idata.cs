using System;
using System.Data;
using System.Runtime.Serialization;
using System.ServiceModel;

using bradavel.data.enums;

namespace bradavel.data.proxy
{
    [System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")]
    [ServiceContract(ConfigurationName = "proxy.Idata")]
    public interface Idata
    {
        [OperationContract(Action = "http://tempuri.org/Idata/Initialize", ReplyAction = "http://tempuri.org/Idata/InitializeResponse")]
        void Initialize(clsEnumsConnectionTypes _ConnectionType, string _Server, string _Database, string _Username, string _Password);

        #region GetDataTable ****************************************
        [OperationContract(Action = "http://tempuri.org/Idata/GetDataTable_Query", ReplyAction = "http://tempuri.org/Idata/GetDataTable_QueryResponse")]
        DataTable GetDataTable_Query(String _Query);

        [OperationContract(Action = "http://tempuri.org/Idata/GetDataTable_Query_DataTableName", ReplyAction = "http://tempuri.org/Idata/GetDataTable_Query_DataTableNameResponse")]
        DataTable GetDataTable_Query_DataTableName(String _Query, String _DataTableName);

        [OperationContract(Action = "http://tempuri.org/Idata/GetDataTable_Query_DataTableName_WithDataTableLoadSchema", ReplyAction = "http://tempuri.org/Idata/GetDataTable_Query_DataTableName_WithDataTableLoadSchemaResponse")]
        DataTable GetDataTable_Query_DataTableName_WithDataTableLoadSchema(String _Query, String _DataTableName, Boolean _WithDataTableLoadSchema);

        [OperationContract(Action = "http://tempuri.org/Idata/GetDataTable_Query_DataTableName_DataTableSchema", ReplyAction = "http://tempuri.org/Idata/GetDataTable_Query_DataTableName_DataTableSchemaResponse")]
        DataTable GetDataTable_Query_DataTableName_DataTableSchema(String _Query, String _DataTableName, String _DataTableSchema);

        [OperationContract(Action = "http://tempuri.org/Idata/GetDataTable_Query_DataTableName_DataTableSchema_WithDataTableLoadSchema", ReplyAction = "http://tempuri.org/Idata/GetDataTable_Query_DataTableName_DataTableSchema_WithDataTableLoadSchemaResponse")]
        DataTable GetDataTable_Query_DataTableName_DataTableSchema_WithDataTableLoadSchema(String _Query, String _DataTableName, String _DataTableSchema, Boolean _WithDataTableLoadSchema);

        #endregion GetDataTable ****************************************



        #region GetDataSet ****************************************

        [OperationContract(Action = "http://tempuri.org/Idata/GetDataSet_Query", ReplyAction = "http://tempuri.org/Idata/GetDataSet_QueryResponse")]
        DataSet GetDataSet_Query(String _Query);

        [OperationContract(Action = "http://tempuri.org/Idata/GetDataSet_Query_DataSetName", ReplyAction = "http://tempuri.org/Idata/GetDataSet_Query_DataSetNameResponse")]
        DataSet GetDataSet_Query_DataSetName(String _Query, String _DataSetName);

        [OperationContract(Action = "http://tempuri.org/Idata/GetDataSet_Query_DataSetName_DataTableName", ReplyAction = "http://tempuri.org/Idata/GetDataSet_Query_DataSetName_DataTableNameResponse")]
        DataSet GetDataSet_Query_DataSetName_DataTableName(String _Query, String _DataSetName, String _DataTableName);

        #endregion GetDataSet ****************************************



        [ServiceKnownType(typeof(string[]))]
        [ServiceKnownType(typeof(clsEnumsConnectionTypes))]
        [OperationContract(Action = "http://tempuri.org/Idata/GetValue_Query_RowIndex_ColumnIndex", ReplyAction = "http://tempuri.org/Idata/GetValue_Query_RowIndex_ColumnIndexResponse")]
        Object GetValue_Query_RowIndex_ColumnIndex(String _Query, Int32 _RowIndex, Int32 _ColumnIndex);


        [OperationContract(Action = "http://tempuri.org/Idata/ExecuteQuery_Query", ReplyAction = "http://tempuri.org/Idata/ExecuteQuery_QueryResponse")]
        void ExecuteQuery_Query(String _Query);

        [OperationContract(Action = "http://tempuri.org/Idata/SaveData_DataTable_Query", ReplyAction = "http://tempuri.org/Idata/SaveData_DataTable_QueryResponse")]
        void SaveData_DataTable_Query(DataTable _DataTable, String _Query);

        #region  WriteDataTableToSQL ****************************************

        [OperationContract(Action = "http://tempuri.org/Idata/WriteDataTableToSQL", ReplyAction = "http://tempuri.org/Idata/WriteDataTableToSQLResponse")]
        DataTable WriteDataTableToSQL(DataTable _DataTableSOURCE, String _DatabaseTARGET, String _SchemaTARGET, String _TableTARGET, Boolean _WithIdentityInsert, Boolean _WithDelete, Boolean _WithDrop, String[] _ExcludedColumnsForUpdate);

        #endregion  WriteDataTableToSQL ****************************************
    }

    [DataContract(Name = "clsEnums.ConnectionTypes", Namespace = "http://schemas.datacontract.org/2004/07/bradavel.data.enums")]
    [System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
    public enum clsEnumsConnectionTypes : int
    {
        [EnumMember]
        SQLServer = 0,
        [EnumMember]
        SQLCE = 1,
        [EnumMember]
        SQLAzure = 2,
        [EnumMember]
        MySQL = 3,
        [EnumMember]
        ORACLE = 4,
        [EnumMember]
        Webservice = 5,
        [EnumMember]
        ProxyData = 6,
        [EnumMember]
        XMLFile = 7,
        [EnumMember]
        TCPIP = 8,
        [EnumMember]
        none = 9,
    }
}

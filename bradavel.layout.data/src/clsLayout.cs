/*
 * Loads a layout XML file into a DataSet and turns the distinct Property, Type and Value entries
 * of its first table into Infragistics ValueList drop-down lists. Both constructors fill the
 * shared fields that the getters read, and Save writes the DataSet back to the path it was read
 * from. The distinct tables are copies taken at construction, so later edits to the DataSet do not
 * show in the value lists.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using Infragistics.Win;

namespace bradavel.layout.data
{
public class clsLayout
{
    public string input_PathFile = "";

    public DataSet return_DataSet = new DataSet();
    public DataView return_DataView = new DataView();
    public DataTable return_DataTable_Properties;
    public DataTable return_DataTable_Types;
    public DataTable return_DataTable_Values;

    /// <summary>
    /// The path joins the executable path, a prefix, the namespace and a suffix with no separator
    /// added, so any slashes must come from those parts.
    /// </summary>
    public clsLayout(string _Namespace)
    {
        input_PathFile = bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutFilenamePrefix + _Namespace + 
            bradavel.layout.foundation._Variables.static_LayoutFilenameSuffix;

        return_DataSet = new DataSet("clsLayout");
        return_DataSet.ReadXml(input_PathFile);
        // Only the first table is used, and dots in its name become underscores, so a table named
        // a.b becomes a_b. A file that yields no table makes this index fail.
        return_DataSet.Tables[0].TableName = return_DataSet.Tables[0].TableName.Replace(".","_");

        return_DataView = new DataView(return_DataSet.Tables[0]);
        // Passing true keeps one row per distinct value, so Property values Width, Width and
        // Height give two rows.
        return_DataTable_Properties = return_DataView.ToTable(true, new string[] {"Property"});
        return_DataTable_Types      = return_DataView.ToTable(true, new string[] {"Type"});
        return_DataTable_Values     = return_DataView.ToTable(true, new string[] {"Value"});
    }
    
    public clsLayout(string _Namespace, string _PathFile)
    {
        input_PathFile = _PathFile;

        return_DataSet = new DataSet("clsLayout");
        return_DataSet.ReadXml(input_PathFile);
        return_DataSet.Tables[0].TableName = return_DataSet.Tables[0].TableName.Replace(".","_");

        return_DataView = new DataView(return_DataSet.Tables[0]);
        return_DataTable_Properties = return_DataView.ToTable(true, new string[] {"Property"});
        return_DataTable_Types      = return_DataView.ToTable(true, new string[] {"Type"});
        return_DataTable_Values     = return_DataView.ToTable(true, new string[] {"Value"});
    }

    public DataSet GetDataSet()
    {
        return return_DataSet;
    }

    public ValueList GetValueList_Properties()
    {
        ValueList return_ValueList = new ValueList();

        foreach (DataRow DataRow_Property in return_DataTable_Properties.Rows)
        {
            // Each item uses the same string as its stored value and its display text, and a
            // DBNull cell becomes an empty string.
            return_ValueList.ValueListItems.Add(DataRow_Property["Property"].ToString(), DataRow_Property["Property"].ToString());
        }

        return return_ValueList;
    }

    public ValueList GetValueList_Types()
    {
        ValueList return_ValueList = new ValueList();

        foreach (DataRow DataRow_Type in return_DataTable_Types.Rows)
        {
            return_ValueList.ValueListItems.Add(DataRow_Type["Type"].ToString(), DataRow_Type["Type"].ToString());
        }

        return return_ValueList;
    }

    public ValueList GetValueList_Values()
    {
        ValueList return_ValueList = new ValueList();

        foreach (DataRow DataRow_Value in return_DataTable_Values.Rows)
        {
            return_ValueList.ValueListItems.Add(DataRow_Value["Value"].ToString(), DataRow_Value["Value"].ToString());
        }

        return return_ValueList;
    }
    
    public void Save()
    {
        // Overwrites the file at input_PathFile with the DataSet's current rows, under the renamed
        // table name.
        return_DataSet.WriteXml(input_PathFile);
    }
}

}

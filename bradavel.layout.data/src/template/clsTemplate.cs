/*
 * Appends a placeholder layout row to a table that holds only a property name.
 */
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;

namespace bradavel.layout.data.template
{
public class clsTemplate
{
    public void InsertEmptyRow(DataTable _DataTable, string _Property)
    {
        DataRow row_AddEmpty = _DataTable.NewRow();
        // The table must have columns named Property, Type and Value, and Type and Value get empty
        // strings rather than DBNull.
        row_AddEmpty[_Variables.static_attribute_File_Property] = _Property;
        row_AddEmpty[_Variables.static_attribute_File_Type] = "";
        row_AddEmpty[_Variables.static_attribute_File_Value] = "";
        _DataTable.Rows.Add(row_AddEmpty);
    }
}

}

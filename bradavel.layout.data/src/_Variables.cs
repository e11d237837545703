using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace bradavel.layout.data
{
public class _Variables
{
	/// <summary>
	/// These names must match the column names of the settings file.
	/// </summary>
	public static string static_attribute_File_Property = "Property"; // Do not delete please ...
    public static string static_attribute_File_Type = "Type"; // Do not delete please ...
    public static string static_attribute_File_Value = "Value"; // Do not delete please ...
}

}

/*
 * Reads and deletes help entries in the exam schema through a shared clsData. GetHelps selects the
 * help rows that belong to a parent record, and the caller names the foreign-key column to filter
 * on. DeleteHelp removes a help entry together with the picture and video rows attached to it, as
 * three separate statements.
 */
using System;
using System.Data;

using bradavel.data;

namespace briraRo.data.help
{
	public class clsHelps
	{
		private clsData private_clsData;

		public clsHelps(clsData _clsData)
		{
			private_clsData = _clsData;
			Initialize();
		}

		/// <summary>
		/// The _HelpFKAttribute argument is placed into the WHERE clause exactly as given. For
		/// example, a picture-owner column name with parent 5 yields rows where that column equals
		/// 5, and no match returns an empty table.
		/// </summary>
		public DataTable GetHelps(String _HelpFKAttribute, int _ParentID)
		{
			string		v_strSQL = "";

			v_strSQL +=	" SELECT * " + Environment.NewLine;
			
			v_strSQL +=	"FROM [" + _Variables.static_Database.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_schema_exam.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_table_Help.Replace("[","").Replace("]","") + "] ";
			v_strSQL +=	Environment.NewLine;

			v_strSQL +=	"WHERE " + _HelpFKAttribute + " = " + _ParentID.ToString();

			return private_clsData.GetDataTable(v_strSQL,_Variables.static_table_Help.Replace("[","").Replace("]",""));
		}

		public void Initialize()
		{
		}

		/// <summary>
		/// Deletes the pictures and videos whose FK_Help equals the ID before deleting the help row
		/// itself. This way the rows pointing at the help are gone before their parent is removed.
		/// Each statement is sent by its own ExecuteQuery call.
		/// </summary>
		public void DeleteHelp(int _HelpID)
		{
			string strSQL = "";

			strSQL =	" DELETE FROM ";
		    strSQL += _Variables.static_Database;
			strSQL +=	"." + _Variables.static_schema_exam;
			strSQL +=	"." + _Variables.static_table_Pictures;
			strSQL +=	" " + Environment.NewLine;

			strSQL +=	"WHERE " + _Variables.static_attribute_Pictures_FK_Help + " = " +  _HelpID.ToString()+ " ";
			strSQL +=	Environment.NewLine;
			private_clsData.ExecuteQuery(strSQL);
			

			strSQL =	" DELETE FROM ";
			strSQL += _Variables.static_Database;
			strSQL +=	"." + _Variables.static_schema_exam;
			strSQL +=	"." + _Variables.static_table_Videos;
			strSQL +=	" " + Environment.NewLine;

			strSQL +=	"WHERE " + _Variables.static_attribute_Videos_FK_Help + " = " +  _HelpID.ToString()+ " ";
			strSQL +=	Environment.NewLine;
			private_clsData.ExecuteQuery(strSQL);
			

			strSQL =	" DELETE FROM ";
		    strSQL += _Variables.static_Database;
			strSQL +=	"." + _Variables.static_schema_exam;
			strSQL +=	"." + _Variables.static_table_Help;
			strSQL +=	" " + Environment.NewLine;

			strSQL +=	"WHERE " + _Variables.static_attribute_Help_ID + " = " +  _HelpID.ToString()+ " ";
			strSQL +=	Environment.NewLine;
			private_clsData.ExecuteQuery(strSQL);
		}
	}
}

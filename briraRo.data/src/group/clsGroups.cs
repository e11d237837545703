/*
 * Runs group queries against the exam schema of the configured database, all through the one
 * clsData passed to the constructor. GetGroupsVectors reads rows from a table-valued function.
 * AddUserToGroup and RemoveUserFromGroup maintain the user-to-group assignment table. Each method
 * builds its SQL text by concatenation and hands it to clsData, and the class keeps no results of
 * its own.
 */
using System;
using System.Data;

using bradavel.data;
using bradavel.languages.foundation;

namespace briraRo.data.group
{
	public class clsGroups
	{
		private clsData private_clsData;
		private clsLanguages private_clsLanguages = new clsLanguages();

		public clsGroups(clsData _clsData)
		{
			private_clsData = _clsData;
		}

		/// <summary>
		/// Returns the rows of the group-vector function, called with the configured vector
		/// separator and 0, ordered by the vector attribute. Brackets are stripped from each
		/// configured name and added back, so a name set as "Foo" or "[Foo]" both become exactly
		/// "[Foo]". The function name is also passed as the name for the resulting DataTable.
		/// </summary>
		public DataTable GetGroupsVectors()
		{
			string		v_strSQL = "";
			
			v_strSQL +=	" SELECT * " + Environment.NewLine;
			v_strSQL +=	"FROM [" + _Variables.static_Database.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_schema_exam.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_function_GetGroupsVectors.Replace("[","").Replace("]","") + "]";
			v_strSQL +=	"('" + _Variables.static_VectorSeperator + "', 0) " +Environment.NewLine;

			v_strSQL +=	"ORDER BY " + _Variables.static_attribute_GetGroupsVectors_Vector + " ";
			v_strSQL +=	Environment.NewLine;

			DataTable v_DataTable = private_clsData.GetDataTable(v_strSQL,_Variables.static_function_GetGroupsVectors);
			return v_DataTable;
		}

		/// <summary>
		/// Adds the user/group pair only when it is not already present, so calling this twice for
		/// the same pair leaves one row. Unlike GetGroupsVectors, these names are used as
		/// configured, without bracket normalising.
		/// </summary>
		public void AddUserToGroup(int _UserID, int _GroupID)
		{
			string strSQL = "";

			strSQL +=	" SELECT count(*) AS [Count] " + Environment.NewLine;
			
            strSQL +=	"FROM " + _Variables.static_Database;
			strSQL +=	"." + _Variables.static_schema_exam;
			strSQL +=	"." + _Variables.static_table_AssignGroupsUsers;
			strSQL +=	" " + Environment.NewLine;

			strSQL +=	"WHERE " + _Variables.static_attribute_AssignGroupsUsers_FK_User + " = " +  _UserID.ToString()+ " ";
			strSQL +=	Environment.NewLine;

            strSQL += "AND   " + _Variables.static_attribute_AssignGroupsUsers_FK_Group + " = " + _GroupID.ToString() + " ";
			strSQL +=	Environment.NewLine;


			//Werte ï¿½berprï¿½fen
            if (private_clsData.GetValue(strSQL,0,0).ToString() == "0")
			{
				strSQL =	" INSERT INTO ";
                strSQL += _Variables.static_Database;
				strSQL +=	"." + _Variables.static_schema_exam;
				strSQL +=	"." + _Variables.static_table_AssignGroupsUsers;
				strSQL +=	" (" + _Variables.static_attribute_AssignGroupsUsers_FK_User + ", " + _Variables.static_attribute_AssignGroupsUsers_FK_Group + ") " + Environment.NewLine;

				strSQL +=	"SELECT " + _UserID.ToString() + ", ";
				strSQL +=	"" + _GroupID.ToString() + " " + Environment.NewLine;

				private_clsData.ExecuteQuery(strSQL);
			}
		}


		/// <summary>
		/// Deletes every assignment row matching both IDs. If the pair was never assigned, the
		/// statement matches nothing and no error is raised here.
		/// </summary>
		public void RemoveUserFromGroup(int _UserID, int _GroupID)
		{
			string strSQL = "";

			strSQL +=	" DELETE FROM ";
		    strSQL += _Variables.static_Database;
			strSQL +=	"." + _Variables.static_schema_exam;
			strSQL +=	"." + _Variables.static_table_AssignGroupsUsers;
			strSQL +=	" " + Environment.NewLine;

			strSQL +=	"WHERE " + _Variables.static_attribute_AssignGroupsUsers_FK_User + " = " +  _UserID.ToString()+ " ";
			strSQL +=	Environment.NewLine;

            strSQL += "AND   " + _Variables.static_attribute_AssignGroupsUsers_FK_Group + " = " + _GroupID.ToString() + " ";
			strSQL +=	Environment.NewLine;

			private_clsData.ExecuteQuery(strSQL);
		}
	}
}

/*
 * Loads one help entry, together with the pictures and videos linked to it, and exposes them as
 * typed values. The constructor stores the help ID and calls Initialize right away, which runs
 * three queries. The first selects the help row by ID. The other two select picture rows and video
 * rows whose FK_Help attribute equals that ID. The scalar properties read the first row of the
 * help table. Pictures and Videos wrap each linked row's ID in a clsPicture or clsVideo built on
 * the same clsData.
 */
using System;
using System.Collections.Generic;
using System.Data;

using bradavel.data;

using briraRo.data.picture;
using briraRo.data.video;

namespace briraRo.data.help
{
	public class clsHelp
	{
		private clsData private_clsData;
		/// <summary>
		/// Filled by Initialize. The scalar properties read only its first row.
		/// </summary>
		private DataTable private_DataTable_Help;
		private DataTable private_DataTable_Pictures;
		private DataTable private_DataTable_Videos;
		private int private_HelpID = 0;

		public clsHelp(clsData _clsData, int _HelpID)
		{
			private_clsData = _clsData;
			private_HelpID = _HelpID;
			Initialize();
		}

		/// <summary>
		/// Falls back to 0 only when the table was never loaded. Otherwise it converts the first
		/// row's ID column through its string form.
		/// </summary>
		public int ID {
			get
			{
				if (private_DataTable_Help != null) return Convert.ToInt32(private_DataTable_Help.Rows[0][_Variables.static_attribute_Help_ID.Replace("[","").Replace("]","")].ToString());
				return 0;
			}
		}
		public Boolean IsTip {
			get
			{
				// Convert.ToBoolean on the string form accepts "True" or "False" in any letter
				// case, which is how DataRow values of a bit column print.
				if (private_DataTable_Help != null) return Convert.ToBoolean(private_DataTable_Help.Rows[0][_Variables.static_attribute_Help_IsTip.Replace("[","").Replace("]","")].ToString());
				return false;
			}
		}
		public String Help {
			get
			{
				if (private_DataTable_Help != null) return private_DataTable_Help.Rows[0][_Variables.static_attribute_Help_Help.Replace("[","").Replace("]","")].ToString();
				return "";
			}
		}

		/// <summary>
		/// Each read builds a new list and constructs a new clsPicture per row. Each of those runs
		/// its own query and loads its own settings table, so callers should keep the list rather
		/// than read the property repeatedly.
		/// </summary>
		public List<briraRo.data.picture.clsPicture> Pictures
		{
			get
			{
				List<briraRo.data.picture.clsPicture> v_clsPictures = new List<picture.clsPicture>();
				foreach (DataRow v_DataRow in private_DataTable_Pictures.Rows)
				{
					v_clsPictures.Add(new briraRo.data.picture.clsPicture(private_clsData, Convert.ToInt32(v_DataRow[_Variables.static_attribute_Pictures_ID.Replace("[","").Replace("]","")].ToString())));
				}
				return v_clsPictures;
			}
		}

		/// <summary>
		/// Like Pictures, each read builds fresh clsVideo objects from the stored video rows, one
		/// per row.
		/// </summary>
		public List<briraRo.data.video.clsVideo> Videos
		{
			get
			{
				List<briraRo.data.video.clsVideo> v_clsVideos = new List<video.clsVideo>();
				foreach (DataRow v_DataRow in private_DataTable_Videos.Rows)
				{
					v_clsVideos.Add(new briraRo.data.video.clsVideo(private_clsData, Convert.ToInt32(v_DataRow[_Variables.static_attribute_Videos_ID.Replace("[","").Replace("]","")].ToString())));
				}
				return v_clsVideos;
			}
		}


		/// <summary>
		/// Public, so it can be called again to reload all three tables after the underlying rows
		/// change. The help row is matched on the literal [ID] column, while the picture and video
		/// rows are matched on the configured FK_Help attributes.
		/// </summary>
		public void Initialize()
		{
			string		v_strSQL = "";

			v_strSQL +=	" SELECT * " + Environment.NewLine;
			
			v_strSQL +=	"FROM [" + _Variables.static_Database.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_schema_exam.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_table_Help.Replace("[","").Replace("]","") + "] ";
			v_strSQL +=	Environment.NewLine;

			v_strSQL +=	"WHERE [ID] = " + private_HelpID.ToString() + " ";
			private_DataTable_Help = private_clsData.GetDataTable(v_strSQL, _Variables.static_table_Help.Replace("[","").Replace("]",""), _Variables.static_schema_exam.Replace("[","").Replace("]",""));


			v_strSQL =  " SELECT * " + Environment.NewLine;
			
			v_strSQL +=	"FROM [" + _Variables.static_Database.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_schema_exam.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_table_Pictures.Replace("[","").Replace("]","") + "] ";
			v_strSQL +=	Environment.NewLine;

			v_strSQL +=	"WHERE " + _Variables.static_attribute_Pictures_FK_Help + " = " + private_HelpID.ToString();
			private_DataTable_Pictures = private_clsData.GetDataTable(v_strSQL, _Variables.static_table_Pictures.Replace("[","").Replace("]",""), _Variables.static_schema_exam.Replace("[","").Replace("]",""));


			v_strSQL =  " SELECT * " + Environment.NewLine;
			
			v_strSQL +=	"FROM [" + _Variables.static_Database.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_schema_exam.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_table_Videos.Replace("[","").Replace("]","") + "] ";
			v_strSQL +=	Environment.NewLine;

			v_strSQL +=	"WHERE " + _Variables.static_attribute_Videos_FK_Help + " = " + private_HelpID.ToString();
			private_DataTable_Videos = private_clsData.GetDataTable(v_strSQL, _Variables.static_table_Videos.Replace("[","").Replace("]",""), _Variables.static_schema_exam.Replace("[","").Replace("]",""));

		}
	}
}

/*
 * Loads one picture row by ID and exposes its columns, together with derived values for display.
 * Initialize runs in the constructor: it selects the row from the exam schema's picture table and
 * builds a settings table from the sys schema. The Src properties turn the stored picture text
 * into data URIs, using a MIME type picked from the "DefaultPictureFormat" setting. The
 * URLComplete properties prefix the stored relative URLs with the "website" setting. Every
 * settings lookup happens at the time a property is read, so setting changes made through the
 * settings table affect later reads.
 */
using System;
using System.Data;

using bradavel.data;
using bradavel.data.settingstable;

using System.Drawing.Imaging;


namespace briraRo.data.picture
{
	public class clsPicture
	{
		private clsData private_clsData;
		/// <summary>
		/// Created in Initialize after the picture row is loaded. The Src and URLComplete
		/// properties depend on it, so Initialize must run before they are used, and the
		/// constructor guarantees that.
		/// </summary>
		private clsSettingsTable private_clsSettingsTable;

		/// <summary>
		/// Holds the single row selected in Initialize. Every property below reads Rows[0].
		/// </summary>
		private DataTable private_DataTable_Picture;

		private int private_PictureID = 0;

		public clsPicture(clsData _clsData, int _PictureID)
		{
			private_clsData = _clsData;
			private_PictureID = _PictureID;
			Initialize();
		}

		public int ID {
			get
			{
				// ID does not check for a database null, unlike the FK properties that follow.
				return Convert.ToInt32(private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_ID.Replace("[","").Replace("]","")].ToString());
			}
		}
		public int FK_Exam {
			get
			{
				// A database null in the exam foreign key yields 0. The same pattern applies to
				// the question, answer and help keys, so 0 means "not linked".
				return private_DataTable_Picture.Rows[0].IsNull(_Variables.static_attribute_Pictures_FK_Exam.Replace("[","").Replace("]","")) ? 0 : Convert.ToInt32(private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_FK_Exam.Replace("[","").Replace("]","")].ToString());
			}
		}
		public int FK_Question {
			get
			{
				return private_DataTable_Picture.Rows[0].IsNull(_Variables.static_attribute_Pictures_FK_Question.Replace("[","").Replace("]","")) ? 0 : Convert.ToInt32(private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_FK_Question.Replace("[","").Replace("]","")].ToString());
			}
		}
		public int FK_Answer {
			get
			{
				return private_DataTable_Picture.Rows[0].IsNull(_Variables.static_attribute_Pictures_FK_Answer.Replace("[","").Replace("]","")) ? 0 : Convert.ToInt32(private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_FK_Answer.Replace("[","").Replace("]","")].ToString());
			}
		}
		public int FK_Help {
			get
			{
				return private_DataTable_Picture.Rows[0].IsNull(_Variables.static_attribute_Pictures_FK_Help.Replace("[","").Replace("]","")) ? 0 : Convert.ToInt32(private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_FK_Help.Replace("[","").Replace("]","")].ToString());
			}
		}

		public string PictureString
		{
			get
			{
				return private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_Picture.Replace("[","").Replace("]","")].ToString();
			}
		}

		public string PictureOriginalString
		{
			get
			{
				return private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureOriginal.Replace("[","").Replace("]","")].ToString();
			}
		}

		public string PictureThumbnailString
		{
			get
			{
				return private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureThumbnail.Replace("[","").Replace("]","")].ToString();
			}
		}

		/// <summary>
		/// The setting is lowercased before matching. So "JPG" becomes "jpg" and gives
		/// "data:image/jpeg;base64," followed by the stored text. An empty setting or an unlisted
		/// value such as "tiff" falls back to PNG. The stored column text is appended as-is, so it
		/// must already be Base64.
		/// </summary>
		public string PictureSrc
		{
			get
			{
				switch (private_clsSettingsTable.GetSetting("DefaultPictureFormat").ToLower())
				{
					case "":
					case "png":
						return "data:image/png;base64," + PictureString;
					case "gif":
						return "data:image/gif;base64," + PictureString;
					case "jpg":
					case "jpeg":
						return "data:image/jpeg;base64," + PictureString;
					case "bmp":
						return "data:image/bmp;base64," + PictureString;
					case "wmf":
						return "data:image/wmf;base64," + PictureString;
					default:
						return "data:image/png;base64," + PictureString;
				}
			}
		}

		/// <summary>
		/// Uses the same format setting as PictureSrc, so the original and the thumbnail are always
		/// labelled with the same MIME type as the main picture.
		/// </summary>
		public string PictureOriginalSrc
		{
			get
			{
				switch (private_clsSettingsTable.GetSetting("DefaultPictureFormat").ToLower())
				{
					case "":
					case "png":
						return "data:image/png;base64," + PictureOriginalString;
					case "gif":
						return "data:image/gif;base64," + PictureOriginalString;
					case "jpg":
					case "jpeg":
						return "data:image/jpeg;base64," + PictureOriginalString;
					case "bmp":
						return "data:image/bmp;base64," + PictureOriginalString;
					case "wmf":
						return "data:image/wmf;base64," + PictureOriginalString;
					default:
						return "data:image/png;base64," + PictureOriginalString;
				}
			}
		}

		/// <summary>
		/// The same mapping again, applied to the thumbnail column.
		/// </summary>
		public string PictureThumbnailSrc
		{
			get
			{
				switch (private_clsSettingsTable.GetSetting("DefaultPictureFormat").ToLower())
				{
					case "":
					case "png":
						return "data:image/png;base64," + PictureThumbnailString;
					case "gif":
						return "data:image/gif;base64," + PictureThumbnailString;
					case "jpg":
					case "jpeg":
						return "data:image/jpeg;base64," + PictureThumbnailString;
					case "bmp":
						return "data:image/bmp;base64," + PictureThumbnailString;
					case "wmf":
						return "data:image/wmf;base64," + PictureThumbnailString;
					default:
						return "data:image/png;base64," + PictureThumbnailString;
				}
			}
		}
		
		
		/// <summary>
		/// Returns the stored relative URL column. A database null prints as an empty string.
		/// </summary>
		public string PictureURL
		{
			get
			{
				return private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureURL.Replace("[","").Replace("]","")].ToString();
			}
		}

		public string PictureOriginalURL
		{
			get
			{
				return private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureURLOriginal.Replace("[","").Replace("]","")].ToString();
			}
		}

		public string PictureThumbnailURL
		{
			get
			{
				return private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureURLThumbnail.Replace("[","").Replace("]","")].ToString();
			}
		}

		/// <summary>
		/// Plain concatenation with no separator added. For example, a website setting of "a/" and
		/// a stored URL of "b.png" give "a/b.png", but "a" and "b.png" give "ab.png".
		/// </summary>
		public string PictureURLComplete
		{
			get
			{
				return private_clsSettingsTable.GetSetting("website") + private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureURL.Replace("[","").Replace("]","")].ToString();
			}
		}

		public string PictureOriginalURLComplete
		{
			get
			{
				return private_clsSettingsTable.GetSetting("website") + private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureURLOriginal.Replace("[","").Replace("]","")].ToString();
			}
		}

		public string PictureThumbnailURLComplete
		{
			get
			{
				return private_clsSettingsTable.GetSetting("website") + private_DataTable_Picture.Rows[0][_Variables.static_attribute_Pictures_PictureURLThumbnail.Replace("[","").Replace("]","")].ToString();
			}
		}
		

		/// <summary>
		/// The row is matched on the literal [ID] column. The table and schema names are passed
		/// with their brackets stripped, the same way clsHelp does.
		/// </summary>
		public void Initialize()
		{
			string		v_strSQL = "";

			v_strSQL +=	" SELECT * " + Environment.NewLine;
			
			v_strSQL +=	"FROM [" + _Variables.static_Database.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_schema_exam.Replace("[","").Replace("]","") + "].";
			v_strSQL +=	"[" + _Variables.static_table_Pictures.Replace("[","").Replace("]","") + "] ";
			v_strSQL +=	Environment.NewLine;

			v_strSQL +=	"WHERE [ID] = " + private_PictureID.ToString();

			private_DataTable_Picture = private_clsData.GetDataTable(v_strSQL, _Variables.static_table_Pictures.Replace("[","").Replace("]",""), _Variables.static_schema_exam.Replace("[","").Replace("]",""));

			// The settings table is loaded from the sys schema rather than the exam schema used
			// for the picture row.
			private_clsSettingsTable = new clsSettingsTable(private_clsData,  _Variables.static_Database,  _Variables.static_schema_sys, _Variables.static_table_Settings, true);

		}
	}
}

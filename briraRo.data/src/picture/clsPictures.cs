/*
 * Stores pictures for a parent record: each picture gets a row in a pictures table plus three
 * image files (resized, format-converted original and thumbnail) uploaded over FTP. Create inserts
 * the row first to obtain its identity, builds the file names from that ID, uploads the files and
 * then writes the relative web paths back into the row. Update rebuilds the same names for an
 * existing ID, overwrites the stored paths and re-uploads the files. GetPictures reads back every
 * row linked to a parent. Image sizes, format, suffixes, paths and encrypted FTP credentials all
 * come from a settings table loaded on each call.
 */
using briraRo.foundation;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using bradavel.data;
using bradavel.data.settingstable;
using bradavel.foundation;
using bradavel.foundation.security;
using bradavel.languages.foundation;
using bradavel.misc.imaging;
using bradavel.network.ftp;

namespace briraRo.data.picture
{
	public class clsPictures
	{
		#region "Events"

		/// <summary>
		/// Subscribers receive a localized progress text for each step of Create.
		/// </summary>
		public delegate void clsPictures_State_EventHandler(string _Text);

		/// <summary>
		/// Static, so one subscriber list is shared by every instance and by every concurrent
		/// Create; it is checked for null before each raise because an event with no handlers is
		/// null.
		/// </summary>
		public static event clsPictures_State_EventHandler GetState;

		#endregion "Events"

		#region "Objects"

		/// <summary>
		/// Data access passed in by the caller; used for all queries here and handed on to each
		/// clsPicture built by GetPictures.
		/// </summary>
		private clsData private_clsData;

		/// <summary>
		/// Supplies the step texts; the third argument to GetText is the English text shown
		/// alongside each key.
		/// </summary>
		private clsLanguages private_clsLanguages = new clsLanguages();

		#endregion "Objects"

		#region "Init"

		public clsPictures(clsData _clsData)
		{
			private_clsData = _clsData;

			// Initialize has an empty body, so this call currently has no effect.
			Initialize(true);
		} // Constructor

		/// <summary>
		/// Returns one clsPicture per row whose given foreign-key column equals _ParentID, or an
		/// empty list when no row matches.
		/// </summary>
		public List<clsPicture> GetPictures(string _PictureFKAttribute, int _ParentID)
		{
			string v_SQL = "";

			List<clsPicture> v_List = new List<clsPicture>();

			v_SQL = " SELECT * " + Environment.NewLine;
			// Brackets are stripped from each configured name and then re-added, so a name stored
			// as "[Pictures]" or "Pictures" both yield exactly one pair of brackets.
			v_SQL += "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Pictures.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;
			// A null column name becomes an empty name through the null-coalescing operator; the
			// parent ID is an int, so it is inserted as a plain number.
			v_SQL += "WHERE [" + (_PictureFKAttribute ?? "").Replace("[", "").Replace("]", "") + "] = " + _ParentID.ToString();

			DataTable v_DataTable = private_clsData.GetDataTable(v_SQL);

			foreach (DataRow v_DataRow in v_DataTable.Rows)
			{
				// DataRow column names carry no brackets, so the configured ID attribute is
				// stripped before lookup; the value goes through ToString and Convert.ToInt32, and
				// each clsPicture is then built from that ID alone.
				v_List.Add(new clsPicture(private_clsData, Convert.ToInt32((v_DataRow[_Variables.static_attribute_Pictures_ID.Replace("[", "").Replace("]", "")]).ToString())));
			}

			return v_List;
		} // GetPictures

		public void Initialize(bool _ForceReload)
		{
		} // Initialize

		#endregion "Init"

		#region "Functions"

		/// <summary>
		/// Steps run in a fixed order: load settings, convert the image, insert the row, upload,
		/// then store the paths. The ID from the insert is needed before any file name can be
		/// built.
		/// </summary>
		public void Create(string _FKAttribute, int _ParentID, Bitmap _Picture, string _PathFile)
		{
			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsPictures.Create.Step1", briraRo.foundation._Variables.static_LanguageNamespace, "Initializing (Step 1 of 5)"));
			}

			string v_SQL = "";

			// The settings table is read once here and queried for every size, path, suffix and
			// credential below.
			clsSettingsTable v_clsSettingsTable = new clsSettingsTable(private_clsData, _Variables.static_Database, _Variables.static_schema_sys, _Variables.static_table_Settings, true);

			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsPictures.Create.Step2", briraRo.foundation._Variables.static_LanguageNamespace, "Picture is read and converted (Step 2 of 5)"));
			}

			clsImaging v_clsImaging = new clsImaging();

			// The resized copy uses PictureHeight and PictureWidth, and all three streams use
			// DefaultPictureFormat; a setting that is not a number makes Convert.ToInt32 throw
			// before anything is written to the database.
			MemoryStream v_Picture = v_clsImaging.GetImageResizedAsMemoryStream(_Picture, v_clsSettingsTable.GetSetting("DefaultPictureFormat"), System.Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureHeight")), System.Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureWidth")));
			MemoryStream v_PictureOriginal = v_clsImaging.GetConvertedAsMemoryStream(_Picture, v_clsSettingsTable.GetSetting("DefaultPictureFormat"));
			MemoryStream v_PictureThumbnail = v_clsImaging.GetThumbnailAsMemoryStream(_Picture, v_clsSettingsTable.GetSetting("DefaultPictureFormat"), System.Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureThumbnailHeight")), System.Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureThumbnailWidth")));

			// Insert the new picture record into the db
			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsPictures.Create.Step3", briraRo.foundation._Variables.static_LanguageNamespace, "Storing Picture in the database (Step 3 of 5)"));
			}

			// Only the foreign-key column is filled; the URL columns are set by the UPDATE at the
			// end.
			v_SQL = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Pictures +
			   " ([" + _FKAttribute.Replace("[", "").Replace("]", "") + "]) " + Environment.NewLine;
			v_SQL += "SELECT " + _ParentID.ToString() + " " + Environment.NewLine;

			// Sent in the same batch as the INSERT so @@IDENTITY returns the identity value
			// generated for the new row in this session.
			v_SQL += "SELECT @@IDENTITY AS [ID] " + Environment.NewLine;
			int v_PictureID = Convert.ToInt32(private_clsData.GetValue(v_SQL, 0, 0).ToString());


			// Send file to internet
			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsPictures.Create.Step4", briraRo.foundation._Variables.static_LanguageNamespace, "Picture FTP upload (Step 4 of 5)"));
			}

			// For ID 42 and "[FK_Exam]", the name part is "42_Exam" followed by PictureSuffix, a
			// dot and the format; Replace removes every "FK_" in the name, not only a leading one.
			// These full paths are FTP targets, built from FTP_URL and WebFilePathAbsolute.
			string v_PicturePath = v_clsSettingsTable.GetSetting("FTP_URL") + v_clsSettingsTable.GetSetting("WebFilePathAbsolute") + v_PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffix") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			string v_PicturePathOriginal = v_clsSettingsTable.GetSetting("FTP_URL") + v_clsSettingsTable.GetSetting("WebFilePathAbsolute") + v_PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixOriginal") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			string v_PicturePathThumbnail = v_clsSettingsTable.GetSetting("FTP_URL") + v_clsSettingsTable.GetSetting("WebFilePathAbsolute") + v_PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixThumbnail") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");

			clsFTP v_clsFTP = new clsFTP();
			// Username and password are stored encrypted and are decrypted with the global
			// password for each upload. If an upload throws, the row keeps only its foreign key,
			// because the UPDATE below is never reached.
			v_clsFTP.UploadFile(v_PicturePath, new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), v_Picture);
			v_clsFTP.UploadFile(v_PicturePathOriginal, new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), v_PictureOriginal);
			v_clsFTP.UploadFile(v_PicturePathThumbnail, new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), v_PictureThumbnail);

			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsPictures.Create.Step5", briraRo.foundation._Variables.static_LanguageNamespace, "Updating database (Step 5 of 5)"));
			}

			// Same file names as the uploads, but prefixed with WebFilePathRelative; these
			// relative paths are what the database stores.
			v_PicturePath = v_clsSettingsTable.GetSetting("WebFilePathRelative") + v_PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffix") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			v_PicturePathOriginal = v_clsSettingsTable.GetSetting("WebFilePathRelative") + v_PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixOriginal") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			v_PicturePathThumbnail = v_clsSettingsTable.GetSetting("WebFilePathRelative") + v_PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixThumbnail") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");

			// Update picture record for ftp file path
			v_SQL = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Pictures + " " +
			Environment.NewLine;
			// Single quotes are doubled so a path containing an apostrophe stays inside the SQL
			// string literal.
			v_SQL += "SET " + _Variables.static_attribute_Pictures_PictureURL + "           =  '" + v_PicturePath.Replace("'", "''") + "', " + Environment.NewLine;
			v_SQL += "    " + _Variables.static_attribute_Pictures_PictureURLOriginal + "   =  '" + v_PicturePathOriginal.Replace("'", "''") + "', " + Environment.NewLine;
			v_SQL += "    " + _Variables.static_attribute_Pictures_PictureURLThumbnail + "  =  '" + v_PicturePathThumbnail.Replace("'", "''") + "' " + Environment.NewLine;
			v_SQL += "WHERE " + _Variables.static_attribute_Pictures_ID + " = " + v_PictureID.ToString() + " " + Environment.NewLine;
			private_clsData.ExecuteQuery(v_SQL);
		} // Create

		/// <summary>
		/// Raises no GetState events and leaves the foreign-key column unchanged; _FKAttribute is
		/// used only to build file names. With the same ID, attribute and settings, the names match
		/// those Create produced, so the uploads overwrite the earlier files.
		/// </summary>
		public void Update(int _PictureID, string _FKAttribute, Bitmap _Picture)
		{
			string v_SQL = "";

			clsSettingsTable v_clsSettingsTable = new clsSettingsTable(private_clsData, _Variables.static_Database, _Variables.static_schema_sys, _Variables.static_table_Settings, true);


			clsImaging v_clsImaging = new clsImaging();

			MemoryStream v_Picture = v_clsImaging.GetImageResizedAsMemoryStream(_Picture, v_clsSettingsTable.GetSetting("DefaultPictureFormat"), Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureHeight")), Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureWidth")));
			MemoryStream v_PictureOriginal = v_clsImaging.GetConvertedAsMemoryStream(_Picture, v_clsSettingsTable.GetSetting("DefaultPictureFormat"));
			MemoryStream v_PictureThumbnail = v_clsImaging.GetThumbnailAsMemoryStream(_Picture, v_clsSettingsTable.GetSetting("DefaultPictureFormat"), Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureThumbnailHeight")), Convert.ToInt32(v_clsSettingsTable.GetSetting("PictureThumbnailWidth")));

			// FTP targets for the uploads at the end; the three names differ only in their suffix
			// setting.
			string v_PicturePath = v_clsSettingsTable.GetSetting("FTP_URL") + v_clsSettingsTable.GetSetting("WebFilePathAbsolute") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffix") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			string v_PicturePathOriginal = v_clsSettingsTable.GetSetting("FTP_URL") + v_clsSettingsTable.GetSetting("WebFilePathAbsolute") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixOriginal") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			string v_PicturePathThumbnail = v_clsSettingsTable.GetSetting("FTP_URL") + v_clsSettingsTable.GetSetting("WebFilePathAbsolute") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixThumbnail") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");

			// Relative paths stored in the row, built from the same name parts as the FTP targets
			// above.
			string v_PictureURL = v_clsSettingsTable.GetSetting("WebFilePathRelative") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffix") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			string v_PictureURLOriginal = v_clsSettingsTable.GetSetting("WebFilePathRelative") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixOriginal") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			string v_PictureURLThumbnail = v_clsSettingsTable.GetSetting("WebFilePathRelative") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + v_clsSettingsTable.GetSetting("PictureSuffixThumbnail") + "." + v_clsSettingsTable.GetSetting("DefaultPictureFormat");
			
			// Update picture record for ftp file path
			v_SQL = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Pictures + " " +
			Environment.NewLine;
			v_SQL += "SET " + _Variables.static_attribute_Pictures_PictureURL + "           =  '" + v_PictureURL.Replace("'", "''") + "', " + Environment.NewLine;
			v_SQL += "    " + _Variables.static_attribute_Pictures_PictureURLOriginal + "   =  '" + v_PictureURLOriginal.Replace("'", "''") + "', " + Environment.NewLine;
			v_SQL += "    " + _Variables.static_attribute_Pictures_PictureURLThumbnail + "  =  '" + v_PictureURLThumbnail.Replace("'", "''") + "' " + Environment.NewLine;
			v_SQL += "WHERE " + _Variables.static_attribute_Pictures_ID + " = " + _PictureID.ToString() + " " + Environment.NewLine;
			// Unlike Create, the row is updated before the uploads, so if an upload fails, the row
			// already holds the new paths.
			private_clsData.ExecuteQuery(v_SQL);

			// Send file to internet
			clsFTP v_clsFTP = new clsFTP();
			// Each upload decrypts the credentials again, as in Create; the three streams go to
			// their matching paths in the order resized, original, thumbnail.
			v_clsFTP.UploadFile(v_PicturePath, new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), v_Picture);
			v_clsFTP.UploadFile(v_PicturePathOriginal, new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), v_PictureOriginal);
			v_clsFTP.UploadFile(v_PicturePathThumbnail, new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new clsSecurity().DecryptString(v_clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), v_PictureThumbnail);
		} // Update

		#endregion "Functions"
	} // clsPictures
} // Namespace

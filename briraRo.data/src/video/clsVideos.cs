/*
 * Stores video files and picture files on an FTP server and records their web paths in the exam
 * schema's Videos and Pictures tables, and lists the videos that belong to a given parent row. All
 * queries go through the data object given to the constructor. Remote paths, file formats, sizes
 * and encrypted FTP credentials are read from the Settings table for each call. Create runs in a
 * fixed order: insert a row to get its identity ID, build file names from that ID, upload the
 * video and then the thumbnail, and write the relative URLs last. It reports each of its five
 * steps through the static GetState event. Update writes the picture URLs first and uploads
 * afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace briraRo.data.video
{
	public class clsVideos
	{
		/* start of constructors and structs and enums and delegates and events and properties and variables definition */
		
		private bradavel.data.clsData private_clsData;

		/// <summary>
		/// The event is static, so one subscriber hears progress from every instance. Each raise
		/// checks for null first, because a C# event with no subscribers is null.
		/// </summary>
		public static event clsPictures_State_EventHandler GetState;
		
		/// <summary>
		/// GetText is called with a key, the language namespace and an English text for the same
		/// step.
		/// </summary>
		private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
		
		public clsVideos(bradavel.data.clsData _clsData)
		{
			private_clsData = _clsData;

			// Initialize has an empty body, so this call has no effect.
			Initialize(true);
		}
		
		/// <summary>
		/// Returns one clsVideo per row whose chosen FK column equals _ParentID. If no row matches,
		/// the list is empty rather than null.
		/// </summary>
		public System.Collections.Generic.List<clsVideo> GetVideos(string _VideoFKAttribute, int _ParentID)
		{
			string query = "";

			System.Collections.Generic.List<clsVideo> list = new System.Collections.Generic.List<clsVideo>();

			query = " SELECT * " + System.Environment.NewLine;
			// Each name has its brackets stripped and then added back, so bracketed and bare
			// inputs give the same text. For example, "[FK_Question]" and "FK_Question" with
			// parent 7 both end in WHERE [FK_Question] = 7.
			query = query + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Videos.Replace("[", "").Replace("]", "") + "] " + System.Environment.NewLine;
			query = query + "WHERE [" + _VideoFKAttribute.Replace("[", "").Replace("]", "") + "] = " + _ParentID.ToString();

			foreach (System.Data.DataRow row in private_clsData.GetDataTable(query).Rows)
			{
				// The ID column is looked up without brackets, because DataRow column names do not
				// include them. Each clsVideo receives the same data object and the row's ID.
				list.Add(new clsVideo(private_clsData, Convert.ToInt32(row[_Variables.static_attribute_Videos_ID.Replace("[", "").Replace("]", "")].ToString())));
			}

			return list;
		}
		
		/// <summary>
		/// The body is empty, and _ForceReload is ignored.
		/// </summary>
		public void Initialize(bool _ForceReload)
		{
		}

		/// <summary>
		/// Step 1 and the settings lookup come first, because every later step needs the settings
		/// values.
		/// </summary>
		public void Create(string _FKAttribute, int _ParentID, string _PathFile)
		{
			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsVideos.Create.Step1", briraRo.foundation._Variables.static_LanguageNamespace, "Initializing (Step 1 of 5)"));
			}
			
			string query = "";
			
			bradavel.data.settingstable.clsSettingsTable clsSettingsTable = new bradavel.data.settingstable.clsSettingsTable(private_clsData, _Variables.static_Database, _Variables.static_schema_sys, _Variables.static_table_Settings, true);

			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsVideos.Create.Step2", briraRo.foundation._Variables.static_LanguageNamespace, "Video is read and converted (Step 2 of 5)"));
			}
			
			// The whole file is read into memory before any database write.
			System.IO.MemoryStream video = new bradavel.misc.video.clsVideo().GetFileAsMemoryStream(_PathFile);

			System.IO.MemoryStream videoThumbnail = new bradavel.misc.video.clsVideo().GetThumbnailAsMemoryStream(_PathFile, 0f);

			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsVideos.Create.Step3", briraRo.foundation._Variables.static_LanguageNamespace, "Storing Video in the database (Step 3 of 5)"));
			}
			
			// The insert sets only the FK column. The SELECT @@IDENTITY in the same batch returns
			// the new row's ID, and GetValue reads it from row 0, column 0.
			query = " INSERT INTO " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Videos + " ([" + _FKAttribute.Replace("[", "").Replace("]", "") + "]) " + System.Environment.NewLine;
			query = query + "SELECT " + _ParentID.ToString() + " " + System.Environment.NewLine;
			query = query + "SELECT @@IDENTITY AS [ID] " + System.Environment.NewLine;

			// From here on, an exception (for example a failed upload) leaves the new row with
			// only its FK set and no URLs.
			int videoID = Convert.ToInt32(private_clsData.GetValue(query, 0, 0).ToString());

			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsVideos.Create.Step4", briraRo.foundation._Variables.static_LanguageNamespace, "Video FTP upload (Step 4 of 5)"));
			}
			
			string intendedRemoteVideoFile = "";
			string intendedRemoteVideoThumbnailFile = "";

			// The FK name minus brackets and "FK_" becomes part of the file name. For example, ID
			// 42 and "[FK_Question]" give FTP_URL + WebFilePathAbsolute + "42_Question" +
			// VideoSuffix + "." + DefaultVideoFormat.
			intendedRemoteVideoFile = clsSettingsTable.GetSetting("FTP_URL") + clsSettingsTable.GetSetting("WebFilePathAbsolute") + videoID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("VideoSuffix") + "." + clsSettingsTable.GetSetting("DefaultVideoFormat");
			intendedRemoteVideoThumbnailFile = clsSettingsTable.GetSetting("FTP_URL") + clsSettingsTable.GetSetting("WebFilePathAbsolute") + videoID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("VideoSuffixThumbnail") + "." + clsSettingsTable.GetSetting("DefaultVideoThumbnailFormat");

			// The FTP username and password are decrypted again for each upload using the global
			// password. The video is uploaded before its thumbnail, and each upload uses a new
			// clsFTP.
			new bradavel.network.ftp.clsFTP().UploadFile(intendedRemoteVideoFile, new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), video);
			new bradavel.network.ftp.clsFTP().UploadFile(intendedRemoteVideoThumbnailFile, new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), videoThumbnail);
			
			/* update the url references */
			if (GetState != null)
			{
				GetState(private_clsLanguages.GetText("clsVideos.Create.Step5", briraRo.foundation._Variables.static_LanguageNamespace, "Updating database (Step 5 of 5)"));
			}
			
			string remoteVideoFile = "";
			string remoteVideoThumbnailFile = "";

			// This is the same file name as the upload, but prefixed with WebFilePathRelative
			// instead of the FTP URL and absolute path. The web path, not the FTP location, is
			// what gets stored.
			remoteVideoFile = clsSettingsTable.GetSetting("WebFilePathRelative") + videoID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("VideoSuffix") + "." + clsSettingsTable.GetSetting("DefaultVideoFormat");
			remoteVideoThumbnailFile = clsSettingsTable.GetSetting("WebFilePathRelative") + videoID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("VideoSuffixThumbnail") + "." + clsSettingsTable.GetSetting("DefaultVideoThumbnailFormat");
			
			query = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Videos + " " + System.Environment.NewLine;
			// Single quotes are doubled so the path stays inside its T-SQL string literal.
			query = query + "SET " + _Variables.static_attribute_Videos_VideoURL + "           =  '" + remoteVideoFile.Replace("'", "''") + "', " + System.Environment.NewLine;
			query = query + "    " + _Variables.static_attribute_Videos_VideoThumbnailURL + "  =  '" + remoteVideoThumbnailFile.Replace("'", "''") + "' " + System.Environment.NewLine;
			// Only the row inserted in step 3 is updated, matched by its ID.
			query = query + "WHERE " + _Variables.static_attribute_Videos_ID + " = " + videoID.ToString() + " " + System.Environment.NewLine;

			private_clsData.ExecuteQuery(query);
		}

		/// <summary>
		/// Handlers receive only the localized text for each step.
		/// </summary>
		public delegate void clsPictures_State_EventHandler(string _Text);
		
		/// <summary>
		/// Despite the class, this method works on the Pictures table. It builds three images from
		/// _Picture: one resized to the PictureHeight and PictureWidth settings, one converted at
		/// full size, and one thumbnail. If any size setting is not numeric, Convert.ToInt32 throws
		/// before anything is written.
		/// </summary>
		public void Update(int _PictureID, string _FKAttribute, System.Drawing.Bitmap _Picture)
		{
			string query = "";

			bradavel.data.settingstable.clsSettingsTable clsSettingsTable = new bradavel.data.settingstable.clsSettingsTable(private_clsData, _Variables.static_Database, _Variables.static_schema_sys, _Variables.static_table_Settings, true);

			System.IO.MemoryStream pictureBig = new bradavel.misc.imaging.clsImaging().GetImageResizedAsMemoryStream(_Picture, clsSettingsTable.GetSetting("DefaultPictureFormat"), Convert.ToInt32(clsSettingsTable.GetSetting("PictureHeight")), Convert.ToInt32(clsSettingsTable.GetSetting("PictureWidth")));
			System.IO.MemoryStream pictureFull = new bradavel.misc.imaging.clsImaging().GetConvertedAsMemoryStream(_Picture, clsSettingsTable.GetSetting("DefaultPictureFormat"));
			System.IO.MemoryStream pictureSmall = new bradavel.misc.imaging.clsImaging().GetThumbnailAsMemoryStream(_Picture, clsSettingsTable.GetSetting("DefaultPictureFormat"), Convert.ToInt32(clsSettingsTable.GetSetting("PictureThumbnailHeight")), Convert.ToInt32(clsSettingsTable.GetSetting("PictureThumbnailWidth")));

			string intendedRemoteFile = "";
			string intendedRemotePictureFileOriginal = "";
			string intendedRemotePictureFileThumbnail = "";

			string remoteFile = "";
			string remotePictureFileOriginal = "";
			string remotePictureFileThumbnail = "";

			// The main file has no suffix, while the original and thumbnail files append their
			// suffix settings. For example, picture 5 and "[FK_Answer]" give "5_Answer." +
			// DefaultPictureFormat for the main file.
			intendedRemoteFile = clsSettingsTable.GetSetting("FTP_URL") + clsSettingsTable.GetSetting("WebFilePathAbsolute") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + "." + clsSettingsTable.GetSetting("DefaultPictureFormat");
			intendedRemotePictureFileOriginal = clsSettingsTable.GetSetting("FTP_URL") + clsSettingsTable.GetSetting("WebFilePathAbsolute") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("PictureSuffixOriginal") + "." + clsSettingsTable.GetSetting("DefaultPictureFormat");
			intendedRemotePictureFileThumbnail = clsSettingsTable.GetSetting("FTP_URL") + clsSettingsTable.GetSetting("WebFilePathAbsolute") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("PictureSuffixThumbnail") + "." + clsSettingsTable.GetSetting("DefaultPictureFormat");

			// The relative paths mirror the three upload names and are the values stored in the
			// database.
			remoteFile = clsSettingsTable.GetSetting("WebFilePathRelative") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + "." + clsSettingsTable.GetSetting("DefaultPictureFormat");
			remotePictureFileOriginal = clsSettingsTable.GetSetting("WebFilePathRelative") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("PictureSuffixOriginal") + "." + clsSettingsTable.GetSetting("DefaultPictureFormat");
			remotePictureFileThumbnail = clsSettingsTable.GetSetting("WebFilePathRelative") + _PictureID.ToString() + "_" + _FKAttribute.Replace("[", "").Replace("]", "").Replace("FK_", "") + clsSettingsTable.GetSetting("PictureSuffixThumbnail") + "." + clsSettingsTable.GetSetting("DefaultPictureFormat");

			/* update the url references */
			query = " UPDATE " + _Variables.static_Database + "." + _Variables.static_schema_exam + "." + _Variables.static_table_Pictures + " " + System.Environment.NewLine;
			// All three URL columns are set in one UPDATE, each quote-escaped.
			query = query + "SET " + _Variables.static_attribute_Pictures_PictureURL + "           =  '" + remoteFile.Replace("'", "''") + "', " + System.Environment.NewLine;
			query = query + "    " + _Variables.static_attribute_Pictures_PictureURLOriginal + "   =  '" + remotePictureFileOriginal.Replace("'", "''") + "', " + System.Environment.NewLine;
			query = query + "    " + _Variables.static_attribute_Pictures_PictureURLThumbnail + "  =  '" + remotePictureFileThumbnail.Replace("'", "''") + "' " + System.Environment.NewLine;
			query = query + "WHERE " + _Variables.static_attribute_Pictures_ID + " = " + _PictureID.ToString() + " " + System.Environment.NewLine;

			// The URLs are written before any upload, so if an upload fails the row already points
			// to a file that may not exist.
			private_clsData.ExecuteQuery(query);

			// The uploads run in order: resized image, full image, thumbnail. Each one decrypts
			// the credentials again.
			new bradavel.network.ftp.clsFTP().UploadFile(intendedRemoteFile, new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), pictureBig);
			new bradavel.network.ftp.clsFTP().UploadFile(intendedRemotePictureFileOriginal, new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), pictureFull);
			new bradavel.network.ftp.clsFTP().UploadFile(intendedRemotePictureFileThumbnail, new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Username"), bradavel.foundation._Variables.static_GlobalPassword), new bradavel.foundation.security.clsSecurity().DecryptString(clsSettingsTable.GetSetting("FTP_Password"), bradavel.foundation._Variables.static_GlobalPassword), pictureSmall);
		}
	}
}

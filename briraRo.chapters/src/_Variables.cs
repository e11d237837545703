/*
 * Holds the chapters plug-in's process-wide settings as public static fields: identity and
 * description strings, file paths, host and error details, a bitmap, and references to a
 * connection type, a data object and the main form. Any code can read or overwrite them, so each
 * value seen is whatever was last assigned.
 */
using System.Globalization;
using System.Reflection;
using System.Drawing;
using bradavel.windows.forms.foundation;
using bradavel.data.enums;
using bradavel.data;
using briraRo.resources;

namespace briraRo.chapters
{
	public class _Variables
	{
		#region static Variables
		public static string static_ApplicationPath = "";
		public static string static_PlugInPath = "";
		public static string static_PlugInFileName = "";
		public static string static_PlugInFileNamePath = "";
		public static string static_PlugInKey = "briraRo.chapters";
		public static string static_PlugInType = "WINDOWS";
		public static string static_PlugInName = "briraRo Chapters";
		public static string static_PlugInShortDescription = "";
		public static string static_PlugInDescription = "";

        /// <summary>
        /// Read once from the executing assembly's name when the class is first initialised.
        /// </summary>
        public static string static_PlugInVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
		public static bool static_IsStandalone = false;
		public static bool static_PlugInLoadInAppDomain = false;
		public static string static_ErrorMessage = "";
		public static string static_ErrorStackTrace = "";
		public static string static_PlugInHostApplication = "";
		/// <summary>
		/// Captured at type initialisation, so later changes to the current culture are not
		/// reflected here.
		/// </summary>
		public static string static_PlugInCulture = CultureInfo.CurrentCulture.Name;

		public static Bitmap static_PlugInImage = images.common.briraRo_chapters;
		public static string static_PlugInParentName = "";
		public static string static_PlugInParentKey = "";
		public static string static_PlugInMainGroupName = "briraRo Management";
		public static string static_PlugInMainGroupKey = "briraRo Management";
		public static string static_PlugInMainIcon = "";
		public static string static_PlugInShortcut = "CTRL+P";
		public static int static_PlugInMaxWindowCount = 1;
		#endregion

		#region static Objects
		/// <summary>
		/// Holds the enum's default value until something assigns it.
		/// </summary>
		public static clsEnums.ConnectionTypes static_ConnectionType;
		public static clsData static_clsData = null;
		/// <summary>
		/// Null until assigned, so readers must check before use.
		/// </summary>
		public static frmMain static_MDIContainer = null;
		#endregion

		#region localisation
		public static string static_LanguageNamespace = "briraRo.chapters";
		#endregion
	}
}

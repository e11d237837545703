using System;
using System.Drawing;
using System.Globalization;
using System.Reflection;

using bradavel.data;
using bradavel.data.enums;
using bradavel.windows.forms.foundation;

namespace bradavel.admin
{
	/// <summary>
	/// Process-wide settings for the plug-in; every member is static, so all windows and callers in
	/// one AppDomain share and overwrite the same values.
	/// </summary>
	public class _Variables
	{
		//Anwendungspfad in dem der Vertine liegt
		public static string static_ApplicationPath = "";

		//PlugIn-Pfad - muss bei jeder Applikation neu vergeben werden
		public static string static_PlugInPath = "";
		public static string static_PlugInFileName = "";
		public static string static_PlugInFileNamePath = "";

		//PlugIn-Informations
		public static string static_PlugInKey = "bradavel.admin";
		/// <summary>
		/// Type, key and name identify the plug-in to the host; changing them changes how the host
		/// finds and lists it.
		/// </summary>
		public static string static_PlugInType = "WINDOWS";
		public static string static_PlugInName = "Contoso Administration";
		public static string static_PlugInShortDescription = "";
		public static string static_PlugInDescription = "";
		/// <summary>
		/// Read once when the type is first touched, from the version of the assembly that contains
		/// this class, not the host's.
		/// </summary>
		public static string static_PlugInVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
		public static bool static_IsStandalone = true;
		public static bool static_PlugInLoadInAppDomain = false;
		
		//Fehlerinformationen die während der Ausführung der Anwendung auftreten können
		public static string static_ErrorMessage = "";
		/// <summary>
		/// Kept next to static_ErrorMessage; only the latest error survives, as each new one
		/// overwrites both.
		/// </summary>
		public static string static_ErrorStackTrace = "";

		//Name der Anwendung die das PlugIn verwendet
		public static string static_PlugInHostApplication = "";

		//Welche Kultur wird in der Anwendung verwendet (en-US, de, de-AT)
		public static string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;

		//Icon/Bild das für das PlugIn verwendet wird bei TreeView - etc.
		public static Bitmap static_PlugInImage = bradavel.admin.resources.Resources.bradavel_admin;

		//Hauptgruppe in der dieses PlugIn angezeigt wird
		public static string static_PlugInParentName = "";
		public static string static_PlugInParentKey = "";
		public static string static_PlugInMainGroupName = "Contoso Software";
		public static string static_PlugInMainGroupKey = "Contoso Software";

		//Symbol das in der Group dargestellt wird
		public static string static_PlugInMainIcon = "";

		//Shortcut auf ein PlugIn bei dem es mehrfach instanziiert wird
		public static string static_PlugInShortcut = "CTRL+A";

		//Maximale Anzahl an Fenstern des PlugIns
		public static int static_PlugInMaxWindowCount = 1;

		//Languages in Namespace registrieren um auf Sprachen im PlugIn zugreifen zu können
		public static string static_LanguageNamespace = "bradavel.admin";

		//Verbindungstyp der Anwendung
		public static bradavel.data.enums.clsEnums.ConnectionTypes static_ConnectionType;

		//Parent Container - damit HostApplication alle Windows - Fenster beenden kann
		public static bradavel.windows.forms.foundation.frmMain static_MDIContainer;

		//Pointer auf Connection-Settings
		public static clsData static_clsData;
	}
}

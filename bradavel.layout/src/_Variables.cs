using System;
using System.Drawing;
using System.Reflection;
using System.Globalization;
using System.Windows.Forms;

using bradavel.windows.forms.foundation;
using bradavel.data;
using bradavel.data.enums;

using bradavel.layout.foundation.resources;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace bradavel.layout
{
    /// <summary>
    /// Klasse für globale Variablen und Laufzeitvariablen innerhalb des layoutes
    /// </summary>
    public class _Variables
    {
        /// <summary>
        /// statische Variable für die Hauptform frmMain
        /// </summary>
        public static frmMain static_MDIContainer = null;

        /// <summary>
        /// statische Variable für die Datenbankverbindung
        /// </summary>
        public static clsEnums.ConnectionTypes static_ConnectionType;

        /// <summary>
        /// statische Variable für die Datenbankverbindung
        /// </summary>
        public static clsData static_clsData = null;

        /// <summary>
        /// statische Variable für den verwendeten Anwendungspath
        /// </summary>
        public static string static_ApplicationPath = "";

        /// <summary>
        /// statische Variable für den verwendeten PlugIn-Pfad
        /// </summary>
        public static string static_PlugInPath = "";

        /// <summary>
        /// statische Variable für den verwendeten PlugIn-Namen
        /// </summary>
        public static string static_PlugInFileName = "";

        /// <summary>
        /// statische Variable für den verwendeten PlugIn-Namen inkl. Pfad
        /// </summary>
        public static string static_PlugInFileNamePath = "";

        /// <summary>
        /// statische Variable für den letzten aufgetretenen Fehler
        /// </summary>
        public static string static_ErrorMessage = "";

        /// <summary>
        /// statische Variable für den letztem aufgetretenen Fehler
        /// </summary>
        public static string static_ErrorStackTrace = "";

        /// <summary>
        /// statische Variable für die PlugIn Informationen
        /// </summary>
        public static string static_PlugInKey = "bradavel.layout";

        /// <summary>
        /// statische Variable für den verwendeten PlugIn Typen
        /// </summary>
        public static string static_PlugInType = "WINDOWS";

        /// <summary>
        /// statische Variable für den Namen der PlugIn-Anwendung
        /// </summary>
        public static string static_PlugInName = "Layout";

        /// <summary>
        /// statische Variable für die Kurzbeschreibung der PlugIn-Anwendung
        /// </summary>
        public static string static_PlugInShortDescription = "";

        /// <summary>
        /// statische Variable für die Langbeschreibung der PlugIn-Anwendung
        /// </summary>
        public static string static_PlugInDescription = "";

        /// <summary>
        /// statische Variable für die Versionierung der PlugIn-Anwendung
        /// </summary>
        public static string static_PlugInVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();

        /// <summary>
        /// statische Variable für das Bild der PlugIn-Anwendung
        /// </summary>
        public static Bitmap static_PlugInImage = Resources.bradavel_layout;

        /// <summary>
        /// statische Variable, ob die Anwendung als Standalone gestartet wird
        /// </summary>
        public static bool static_IsStandalone = true;

        /// <summary>
        /// statische Variable, ob die PlugIn-Anwendung in einer eigenen AppDomain gestartet wird
        /// </summary>
        public static bool static_PlugInLoadInAppDomain = false;

        /// <summary>
        /// statische Variable für den Namen der Host-Anwendung
        /// </summary>
        public static string static_PlugInHostApplication = "";

        /// <summary>
        /// statische Variable für die Kultur
        /// </summary>
        public static string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;

        /// <summary>
        /// statische Variable für den Namen der parentPlugIn-Anwendung
        /// </summary>
        public static string static_PlugInParentName = "";

        /// <summary>
        /// statische Variable für den Key der parentPlugIn-Anwendung
        /// </summary>
        public static string static_PlugInParentKey = "";

        /// <summary>
        /// statische Variable für den Namen der Main-Gruppe des PlugIns
        /// </summary>
        public static string static_PlugInMainGroupName = "Northwind Software";

        /// <summary>
        /// statische Variable für den Key der Main-Gruppe des PlugIns
        /// </summary>
        public static string static_PlugInMainGroupKey = "Bradavel GmbH";

        /// <summary>
        /// statische Variable des Icon-Pfads der Main-Gruppe des PlugIns
        /// </summary>
        public static string static_PlugInMainIcon = "";

        /// <summary>
        /// statische Variable für den Shortcut des PlugIns
        /// </summary>
        public static string static_PlugInShortcut = "CTRL+L";

        /// <summary>
        /// statische Variable für die Anzahl an gleichzeitig geöffneten Fenstern des PlugIns
        /// </summary>
        public static int static_PlugInMaxWindowCount = 2;

        #region static_LanguageNamespace
        /// <summary>
        /// statische Variable für den PARA-Language-Namespace der PlugIn-Anwendung
        /// </summary>
        public static string static_LanguageNamespace = "bradavel.layout";
        #endregion
    }
}

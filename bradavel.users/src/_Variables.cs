/*
 * Holds the plug-in's identity, settings and shared runtime state as public static fields, so any
 * code that can reach this class reads and writes one process-wide copy without holding an
 * instance.
 */
#region

using System.Drawing;
using System.Globalization;
using System.Reflection;
using bradavel.data;
using bradavel.data.enums;
using bradavel.users.foundation.resources;
using bradavel.windows.forms.foundation;

#endregion

namespace bradavel.users
{
    public class _Variables
    {
        public static string static_ApplicationPath = "";
        public static string static_PlugInPath = "";
        public static string static_PlugInFileName = "";
        public static string static_PlugInFileNamePath = "";
        public static string static_PlugInKey = "bradavel.users";
        public static string static_PlugInType = "WINDOWS";
        public static string static_PlugInName = "Contoso Users";
        public static string static_PlugInShortDescription = "";
        public static string static_PlugInDescription = "";
        /// <summary>
        /// Read from the executing assembly's version once, when the type initializes, and
        /// formatted by Version.ToString.
        /// </summary>
        public static string static_PlugInVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public static bool static_IsStandalone = false;
        public static bool static_PlugInLoadInAppDomain = false;
        /// <summary>
        /// Both error fields start empty, and because they are static, each new assignment replaces
        /// the previous value.
        /// </summary>
        public static string static_ErrorMessage = "";
        public static string static_ErrorStackTrace = "";
        public static string static_PlugInHostApplication = "";
        /// <summary>
        /// Captured once at type initialization, so a later change to the current culture is not
        /// reflected here.
        /// </summary>
        public static string static_PlugInCulture = CultureInfo.CurrentCulture.Name;
        public static Bitmap static_PlugInImage = Resources.users;
        public static string static_PlugInParentName = "";
        public static string static_PlugInParentKey = "";
        public static string static_PlugInMainGroupName = "Contoso Ltd";
        public static string static_PlugInMainGroupKey = "Bradavel GmbH";
        public static string static_PlugInMainIcon = "";
        public static string static_PlugInShortcut = "CTRL+U";
        public static int static_PlugInMaxWindowCount = 1;
        /// <summary>
        /// These three fields are never set here, so they hold null or the enum's zero value until
        /// assigned.
        /// </summary>
        public static clsEnums.ConnectionTypes static_ConnectionType;
        public static clsData static_clsData;
        public static frmMain static_MDIContainer;
    }
}

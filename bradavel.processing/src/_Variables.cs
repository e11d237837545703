/*
 * Holds the plug-in's settings as public static fields that clsStart writes from its input_
 * setters and reads back through its return_ getters. Because the fields are static, every
 * clsStart instance in the same application domain shares one set of values, so a value written by
 * one instance is what any other instance reads.
 */
using bradavel.windows.forms.foundation;
using bradavel.processing.foundation;
using bradavel.data.enums;

namespace bradavel.processing
{
    public class _Variables
    {
        public _Variables() { }

        #region Define Static (Ones you can change)

        public static string static_ApplicationPath = "";

        public static string static_PlugInPath = "";
        public static string static_PlugInFileName = "";
        public static string static_PlugInFileNamePath = "";
        public static string static_PlugInKey = "bradavel.processing";
        public static string static_PlugInType = "WINDOWS";
        public static string static_PlugInName = "Example Processing";
        public static string static_PlugInShortDescription = "";
        public static string static_PlugInDescription = "";
        /// <summary>
        /// Read once, when the type is first initialised, from the version of the executing
        /// assembly. Load puts it into the window title.
        /// </summary>
        public static string static_PlugInVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public static bool static_IsStandalone = true;
        public static bool static_PlugInLoadInAppDomain = false;
        /// <summary>
        /// No initialiser, so these three hold their defaults (the enum's zero value, or null)
        /// until the host assigns them through clsStart.
        /// </summary>
        public static clsEnums.ConnectionTypes static_ConnectionType;
        public static bradavel.data.clsData static_clsData;
        public static string static_ErrorMessage = "";
        public static string static_ErrorStackTrace = "";
        /// <summary>
        /// Load checks this for null and only makes its form an MDI child when the host has
        /// supplied a container.
        /// </summary>
        public static frmMain static_MDIContainer;
        public static string static_PlugInHostApplication = "";
        /// <summary>
        /// Starts as the thread's current culture name at type initialisation. input_PlugInCulture
        /// overwrites it later.
        /// </summary>
        public static string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
        public static System.Drawing.Bitmap static_PlugInImage = bradavel.processing.foundation.Resources.bradavel_processing;
        public static string static_PlugInParentName = "";
        public static string static_PlugInParentKey = "";
        public static string static_PlugInMainGroupName = "Example Company";
        public static string static_PlugInMainGroupKey = "Bradavel GmbH";
        public static string static_PlugInMainIcon = "";
        public static string static_PlugInShortcut = "CTRL+P";
        public static int static_PlugInMaxWindowCount = 1;
        #endregion
    }
}

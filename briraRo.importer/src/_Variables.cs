/*
 * Holds the plug-in's shared settings as public static fields: its identity, file paths, host and
 * culture details, error text, data connection and menu grouping. The empty path, error and host
 * fields stay empty until other code assigns them.
 */
namespace briraRo.importer {
    using System;
    using System.Drawing;
    using System.Reflection;
    using System.Globalization;
    using bradavel.data;
    using bradavel.windows.forms.foundation;

    public class _Variables {

        #region " variables "

        public static string static_ApplicationPath = "";
        public static string static_PlugInPath = "";
        public static string static_PlugInFileName = "";
        public static string static_PlugInFileNamePath = "";

        public static string static_PlugInKey = "briraRo.importer";
        public static string static_PlugInType = "WINDOWS";
        public static string static_PlugInName = "briraRo Importer";
        public static string static_PlugInShortDescription = "";
        public static string static_PlugInDescription = "";
        /// <summary>
        /// Read from the executing assembly's version once, when the type is first initialized;
        /// Version.ToString joins the defined parts with dots.
        /// </summary>
        public static string static_PlugInVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public static bool static_IsStandalone = false;
        public static bool static_PlugInLoadInAppDomain = false;

        public static string static_ErrorMessage = "";
        public static string static_ErrorStackTrace = "";
        public static string static_PlugInHostApplication = "";
        /// <summary>
        /// Captured at type initialization, so later changes to the current culture are not
        /// reflected here.
        /// </summary>
        public static string static_PlugInCulture = CultureInfo.CurrentCulture.Name;
        /// <summary>
        /// Without an initializer, this holds the enum's default and the data object below stays
        /// null until assigned.
        /// </summary>
        public static bradavel.data.enums.clsEnums.ConnectionTypes static_ConnectionType;
        public static clsData static_clsData;

        public static Bitmap static_PlugInImage = briraRo.resources.images.common.briraRo_groups;
        public static string static_PlugInParentName = "";
        public static string static_PlugInParentKey = "";
        public static string static_PlugInMainGroupName = "briraRo Management";
        public static string static_PlugInMainGroupKey = "briraRo Management";
        public static string static_PlugInMainIcon = "";
        public static string static_PlugInShortcut = "CTRL+I";
        public static int static_PlugInMaxWindowCount = 1;
        /// <summary>
        /// Null until a main form instance is assigned.
        /// </summary>
        public static frmMain static_MDIContainer;

        public static string static_LanguageNamespace = "briraRo.importer";

        #endregion
    }
}

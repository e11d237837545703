/*
 * Holds process-wide static settings for one plug-in (identity, menu grouping, culture, image,
 * error text, and shared data and window references), set by field initializers in declaration
 * order when the class is first used.
 */
using System;
using System.Reflection;

namespace bradavel.languages
{
    public class _Variables
    {
        #region public string Variablen

        public static string static_ApplicationPath = "";
        public static string static_PlugInPath = "";
        public static string static_PlugInFileName = "";
        public static string static_PlugInFileNamePath = "";
        public static string static_PlugInKey = "bradavel.languages";
        public static string static_PlugInType = "WINDOWS";
        public static string static_PlugInName = "Bradavel Languages";
        public static string static_PlugInShortDescription = "";
        public static string static_PlugInDescription = "";
        /// <summary>
        /// Read once from the executing assembly's version metadata, so it follows the built
        /// assembly rather than any setting here.
        /// </summary>
        public static string static_PlugInVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public static bool static_IsStandalone = true;
        public static bool static_PlugInLoadInAppDomain = false;
        public static string static_ErrorMessage = "";
        public static string static_ErrorStackTrace = "";
        public static string static_PlugInHostApplication = "";
        /// <summary>
        /// Captured once at type initialization, so later changes to the thread's culture are not
        /// reflected here.
        /// </summary>
        public static string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
        public static System.Drawing.Bitmap static_PlugInImage = foundation.resources.Resources.bradavel_languages;

        public static string static_PlugInParentName = "";
        public static string static_PlugInParentKey = "";
        public static string static_PlugInMainGroupName = "Bradavel GmbH";
        public static string static_PlugInMainGroupKey = "Bradavel GmbH";
        public static string static_PlugInMainIcon = "";
        public static string static_PlugInShortcut = "CTRL+L";
        public static int static_PlugInMaxWindowCount = 2;
        public static string static_LanguageNamespace = "bradavel.languages";

        /// <summary>
        /// Until assigned, this holds the enum's zero value.
        /// </summary>
        public static bradavel.data.enums.clsEnums.ConnectionTypes static_ConnectionType;

        /// <summary>
        /// Stays null until assigned, so readers must expect null before then.
        /// </summary>
        public static bradavel.data.clsData static_clsData;

        /// <summary>
        /// Also null until assigned.
        /// </summary>
        public static bradavel.windows.forms.foundation.frmMain static_MDIContainer;

        #endregion
    }
}

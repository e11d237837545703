/*
 * Holds process-wide plug-in settings as public mutable static fields: identity strings, paths,
 * error text, and shared handles to the main form and a data object. Any code may read or
 * overwrite them. The initializers that call into reflection, culture and resources are evaluated
 * once by the type initializer, not on each read.
 */
using System;

using System.Windows.Forms;

using bradavel.data;
using bradavel.layout;

using briraRo.data;


namespace briraRo.exams
{
    public class _Variables
    {
        /// <summary>
        /// All state is static, so instances carry no data of their own.
        /// </summary>
        public _Variables()
            : base()
        {
        }

        public static bradavel.windows.forms.foundation.frmMain static_MDIContainer;

        public static string static_ApplicationPath = "";
        public static string static_PlugInPath = "";
        public static string static_PlugInFileName = "";
        public static string static_PlugInFileNamePath = "";
        public static string static_PlugInKey = "briraRo.exams";
        public static string static_PlugInType = "WINDOWS";
        public static string static_PlugInName = "briraRo Exams";
        public static string static_PlugInShortDescription = "";
        public static string static_PlugInDescription = "";
        /// <summary>
        /// Read from the assembly containing this class, not from the host application's assembly.
        /// </summary>
        public static string static_PlugInVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public static bool static_IsStandalone = false;
        public static bool static_PlugInLoadInAppDomain = false;
        public static string static_ErrorMessage = "";
        public static string static_ErrorStackTrace = "";
        public static string static_PlugInHostApplication = "";
        /// <summary>
        /// Captured once, so later changes to the thread's current culture do not update this
        /// value.
        /// </summary>
        public static string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
        public static System.Drawing.Bitmap static_PlugInImage = briraRo.resources.images.common.briraRo_exams;
        public static string static_PlugInParentName = "";
        public static string static_PlugInParentKey = "";
        public static string static_PlugInMainGroupName = "briraRo Management";
        public static string static_PlugInMainGroupKey = "briraRo Management";
        public static string static_PlugInMainIcon = "";
        public static string static_PlugInShortcut = "CTRL+E";
        public static int static_PlugInMaxWindowCount = 1;
        public static string static_LanguageNamespace = "briraRo.exams";

        public static bradavel.data.enums.clsEnums.ConnectionTypes static_ConnectionType;
        /// <summary>
        /// Stays null until some code assigns it.
        /// </summary>
        public static clsData static_clsData;
    }
}

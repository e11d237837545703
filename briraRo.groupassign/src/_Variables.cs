/*
 * Holds process-wide static state for the group-assign plug-in: a shared connection type, data
 * object and main MDI window, plus the descriptive metadata a host can read to list and load it.
 * The fields are plain mutable statics with no locking, and the reference-typed ones start as null
 * or empty strings until assigned.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
//
using infra = Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
//
using briraRo.resources;
//

namespace briraRo.groupassign
{
    public class _Variables
    {
        //Global Variables
        public static bradavel.data.enums.clsEnums.ConnectionTypes static_ConnectionType;
        public static bradavel.data.clsData static_clsData;
        public static bradavel.windows.forms.foundation.frmMain static_MDIContainer;

      
        public static string static_ApplicationPath = "";

        //Plug-In
        public static string static_PlugInPath = "";
        public static string static_PlugInFileName = "";
        public static string static_PlugInFileNamePath = "";
        /// <summary>
        /// The key is the same text as this class's namespace.
        /// </summary>
        public static string static_PlugInKey = "briraRo.groupassign";
        public static string static_PlugInType = "WINDOWS";
        public static string static_PlugInName = "briraRo Group Assign";
        public static string static_PlugInShortDescription = "";
        public static string static_PlugInDescription = "";
        /// <summary>
        /// Read once when the type is initialized, from the assembly containing this class, so it
        /// reports this plug-in's version rather than the host's.
        /// </summary>
        public static string static_PlugInVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public static bool static_IsStandalone = false;
        public static bool static_PlugInLoadInAppDomain = false;
        public static string static_ErrorMessage = "";
        public static string static_ErrorStackTrace = "";
        public static string static_PlugInHostApplication = "";
        /// <summary>
        /// Captured at type initialization; later changes to the thread's culture are not
        /// reflected.
        /// </summary>
        public static string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
        /// <summary>
        /// The explicit cast throws during type initialization if the resource is not a Bitmap.
        /// </summary>
        public static System.Drawing.Bitmap static_PlugInImage = (System.Drawing.Bitmap)briraRo.resources.images.common.briraRo_groupassign;
        public static string static_PlugInParentName = "";
        public static string static_PlugInParentKey = "";
        public static string static_PlugInMainGroupName = "briraRo Management";
        public static string static_PlugInMainGroupKey = "briraRo Management";
        public static string static_PlugInMainIcon = "";
        public static string static_PlugInShortcut = "CTRL+A";
        //Window Options
        public static int static_PlugInMaxWindowCount = 1;
        //Language
        public static string static_LanguageNamespace = typeof(_Variables).Namespace;

    }
}

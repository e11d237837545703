/*
 * Holds process-wide settings for a reporting plug-in in public static fields: descriptive
 * metadata, the last error's message and stack trace, the data connection and the hosting main
 * window. Any code can read or overwrite them, and nothing here locks them, so what a reader sees
 * depends on the order in which other code assigns them.
 */
#region Standard
using System;
using System.Windows;
using System.Data.Entity;
#endregion

#region Application
using bradavel.data;
using bradavel.data.enums;
using bradavel.windows.forms.foundation;
using bradavel.reporting.data.entities;
using bradavel.reporting.foundation.resources;
#endregion

namespace bradavel.reporting
{
    public class _Variables
    {
        static public string static_ApplicationPath = "";
        static public string static_PlugInPath = "";
        static public string static_PlugInFileName = "";
        static public string static_PlugInFileNamePath = "";
        static public string static_PlugInKey = "bradavel.reporting";
        static public string static_PlugInType = "WINDOWS";
        static public string static_PlugInName = "Bradavel Reporting";
        static public string static_PlugInShortDescription = "";
        static public string static_PlugInDescription = "";
        /// <summary>
        /// Read once, when the type is first used, from the version of the assembly that contains
        /// this class.
        /// </summary>
        static public string static_PlugInVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        static public bool static_IsStandalone = false;
        static public bool static_PlugInLoadInAppDomain = false;

        static public string static_ErrorMessage = "";
        static public string static_ErrorStackTrace = "";
        static public string static_PlugInHostApplication = "";
        /// <summary>
        /// Captured when the type is initialized, so later changes to the current culture are not
        /// reflected here.
        /// </summary>
        static public string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
        static public System.Drawing.Bitmap static_PlugInImage = global::bradavel.reporting.foundation.resources.Resources.reporting;
        static public string static_PlugInParentName = "";
        static public string static_PlugInParentKey = "";
        static public string static_PlugInMainGroupName = "Bradavel GmbH";
        static public string static_PlugInMainGroupKey = "Bradavel GmbH";
        static public string static_PlugInMainIcon = "";
        static public string static_PlugInShortcut = "CTRL+R";
        static public int static_PlugInMaxWindowCount = 1;

        /// <summary>
        /// Keeps the enum's default value until other code assigns it.
        /// </summary>
        static public bradavel.data.enums.clsEnums.ConnectionTypes static_ConnectionType;
        /// <summary>
        /// Stays null until other code assigns it.
        /// </summary>
        static public bradavel.data.clsData static_clsData;

        /// <summary>
        /// Stays null until other code assigns it.
        /// </summary>
        static public bradavel.windows.forms.foundation.frmMain static_MDIContainer;
    }
}

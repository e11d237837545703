/*
 * Holds the plug-in's settings as public static fields, so any code shares one copy without
 * creating an instance. All initializers run once when the type is first used; the paths, data
 * object, connection type and container form stay empty, null or default until assigned.
 */
using System;
using System.Globalization;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using Microsoft.Win32;

using bradavel.layout;
using bradavel.data;
using bradavel.reporting.data;
using bradavel.users.data;
using briraRo.data;

using bradavel.windows.forms.foundation;
using bradavel.layout.windows;
using bradavel.users.windows;
using briraRo.windows;

using bradavel.languages.foundation;

using briraRo.resources;


namespace briraRo.myexams
{
	public class _Variables
	{

    #region compulsory elements from sample, change what is necessary to get a working plug-in

    /// <summary>
    /// The constructor is empty because all state is static, so an instance carries nothing of its
    /// own.
    /// </summary>
    public _Variables()
    {
    }

    #region standard variables

    public static bradavel.data.enums.clsEnums.ConnectionTypes  static_ConnectionType;
    public static bradavel.data.clsData static_clsData;
    public static bradavel.windows.forms.foundation.frmMain static_MDIContainer;
    public static string  static_ApplicationPath = "";

    // plug-in specific variables

    public static string  static_PlugInPath = "";
    public static string  static_PlugInFileName = "";
    public static string  static_PlugInFileNamePath = "";
    public static string  static_PlugInKey = "briraRo.myexams";
    public static string  static_PlugInType = "WINDOWS";
    public static string  static_PlugInName = "briraRo My Exams";
    public static string  static_PlugInShortDescription = "";
    public static string  static_PlugInDescription = "";
    /// <summary>
    /// Read from this assembly's metadata during type initialization and formatted as a four-part
    /// version string, for example 1.0.0.0.
    /// </summary>
    public static string  static_PlugInVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
    public static bool    static_IsStandalone = false;
    public static bool    static_PlugInLoadInAppDomain = false;

    // error strategy building

    public static string  static_ErrorMessage = "";
    public static string  static_ErrorStackTrace = "";

    // communication with host / layout

    public static string  static_PlugInHostApplication = "";
    /// <summary>
    /// Captured once during type initialization, so a later change of the thread's current culture
    /// does not update it; a culture name looks like en-US.
    /// </summary>
    public static string  static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
    /// <summary>
    /// Loaded from the resource class during type initialization; if that access throws, the whole
    /// type fails to initialize.
    /// </summary>
    public static Bitmap  static_PlugInImage = briraRo.resources.images.common.briraRo_myexams;

    public static string  static_PlugInParentName = "";
    public static string  static_PlugInParentKey = "";
    public static string  static_PlugInMainGroupName = "briraRo";
    public static string  static_PlugInMainGroupKey = "briraRo";
    public static string  static_PlugInMainIcon = "";
    public static string  static_PlugInShortcut = "CTRL+M";
    public static int   static_PlugInMaxWindowCount = 1;

    /// <summary>
    /// Holds the same text as static_PlugInKey, but it is a separate field, so changing one leaves
    /// the other unchanged.
    /// </summary>
    public static string  static_LanguageNamespace = "briraRo.myexams";

    #endregion 

    #endregion
    }


}

using System;
using System.IO;
using System.Reflection;
using System.Collections.Generic;

namespace bradavel.foundation
{
    /// <summary>
    /// Global values of the framework. The program sets name, product, company, version and the
    /// registry key paths at start (briraRo.clsBase.Main); everything else has its default here.
    /// </summary>
    public class _Variables
    {
        #region Application

        /// <summary>
        /// Short name of the program, used as prefix of saved settings and as message box title.
        /// </summary>
        public static string static_Name = "bradavel";

        public static string static_Product = "bradavel";

        public static string static_Company = "";

        public static string static_CompanyURL = "https://www.example.com/";

        public static string static_Version = "";

        public static string static_VersionShort = "";

        /// <summary>
        /// Name of the environment shown in the title bar of frmMain (for example "TEST"); empty
        /// for production, which shows no environment.
        /// </summary>
        public static string current_Environment = "";

        public static bool current_IsTestApplication = false;

        /// <summary>
        /// Namespace of the framework's own texts in the language tables.
        /// </summary>
        public static string static_LanguageNamespace = "bradavel";

        /// <summary>
        /// Password for EncryptString/DecryptString of stored passwords and credentials. Values
        /// encrypted with one password can only be read with the same one.
        /// </summary>
        public static string static_GlobalPassword = "bradavel.foundation";

        /// <summary>
        /// Separator of values kept together in one string (detail values, weekday lists). One
        /// character, since callers pass it to Convert.ToChar.
        /// </summary>
        public static string static_SplitDelimiter = ",";

        #endregion

        #region Executable

        /// <summary>
        /// Folder of the running program, ending with a directory separator, so file names are
        /// appended directly.
        /// </summary>
        public static string static_ExecutablePath = AppDomain.CurrentDomain.BaseDirectory.EndsWith(Path.DirectorySeparatorChar.ToString()) ? AppDomain.CurrentDomain.BaseDirectory : AppDomain.CurrentDomain.BaseDirectory + Path.DirectorySeparatorChar;

        /// <summary>
        /// File name of the running program (empty when the process was not started from a
        /// managed executable).
        /// </summary>
        public static string static_ExecutableFile = Assembly.GetEntryAssembly() != null ? Path.GetFileName(Assembly.GetEntryAssembly().Location) : "";

        /// <summary>
        /// The XML settings file beside the program: its name with the extension .xml.
        /// </summary>
        public static string static_ExecutableConfigPathFile = static_ExecutablePath + (static_ExecutableFile != "" ? Path.GetFileNameWithoutExtension(static_ExecutableFile) : static_Name) + ".xml";

        #endregion

        #region Registry

        /// <summary>
        /// Key paths of the saved user settings (below HKEY_CURRENT_USER\Software), see
        /// settings.clsSettings. The program sets them from static_Product.
        /// </summary>
        public static string static_RegKeySettings = static_Product + "\\settings";

        public static string static_RegKeySettingsLists = static_Product + "\\settings\\lists";

        public static string static_RegKeyForms = static_Product + "\\settings\\forms";

        #endregion

        #region PlugIns

        /// <summary>
        /// Plug-in DLLs are built into the folder plugins beside the program.
        /// </summary>
        public static string static_PlugInDirectory = static_ExecutablePath + "plugins\\";

        public static string static_PlugInFileSearch = "*.dll";

        /// <summary>
        /// Suffix after the DLL name that gives the start class of a plug-in
        /// (bradavel.users.dll starts bradavel.users.clsStart).
        /// </summary>
        public static string static_InterfaceStartClass = ".clsStart";

        /// <summary>
        /// Loaded plug-ins: file name to full path.
        /// </summary>
        public static Dictionary<string, string> static_PlugIns = new Dictionary<string, string>();

        public static bool static_CheckForPlugIns = true;

        /// <summary>
        /// Milliseconds between two looks into the plug-in folder.
        /// </summary>
        public static int static_PlugInCheckInterval = 10000;

        /// <summary>
        /// When true a plug-in is shown only to users with the permission "PlugIn" for its file.
        /// </summary>
        public static bool static_CheckPlugInPermission = true;

        #endregion
    }
}

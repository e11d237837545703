/*
 * A plugin entry point that a host application configures and then starts. The host writes paths,
 * key, culture, connection data and an MDI container through write-only properties, and each
 * setter stores the value in a public static field of _Variables. The host reads metadata such as
 * name, version, image, menu group and shortcut back the same way. Load then opens the exam
 * selection form. Because all state lives in statics, every clsStart instance in the same
 * AppDomain shares it, and inputs must be set before Load reads them.
 */
using System;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using bradavel.windows.interfaces;
using bradavel.data.interfaces;
using bradavel.foundation.interfaces;
using bradavel.data;
using bradavel.data.enums;
using bradavel.windows.forms.foundation;

//
// Dateibeschreibung:   Standart Schnittstelle um das Plugin zu initialisieren
//
namespace briraRo.exam
{
    /// <summary>
    /// Dateibeschreibung:   Standart Schnittstelle um das Plugin zu initialisieren
    /// </summary>
    public class clsStart : MarshalByRefObject, clsPlugInInterfaceStandard, clsPlugInInterfaceBaseData, clsPlugInInterfaceBase
    {
        #region myVariables

        /// <summary>
        /// Used by return_PlugInName and return_PlugInMainGroupName to look up localized texts.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();

        #endregion myVariables

        #region ExternalInputpParameters

        /// <summary>
        /// These setters have no getters, so the host can assign the values but cannot read them
        /// back through clsStart.
        /// </summary>
        public string input_ApplicationPath { set { _Variables.static_ApplicationPath = value; } }
        public string input_PlugInPath { set { _Variables.static_PlugInPath = value; } }
        public string input_PlugInFileName { set { _Variables.static_PlugInFileName = value; } }
        public string input_PlugInFileNamePath { set { _Variables.static_PlugInFileNamePath = value; } }
        /// <summary>
        /// Load checks this container; if the host never sets it, the form opens as an ordinary
        /// top-level window instead of an MDI child.
        /// </summary>
        public frmMain input_MDIContainer { set { _Variables.static_MDIContainer = value; } }

        /// <summary>
        /// The key is the one input that can also be read back; it starts as "briraRo.exam" until the
        /// host assigns one.
        /// </summary>
        public string input_PlugInKey { get { return _Variables.static_PlugInKey; } set { _Variables.static_PlugInKey = value; } }

        #endregion ExternalInputpParameters

        #region ExternalExportParameters

        /// <summary>
        /// Both report whatever is stored in _Variables, which starts as empty strings.
        /// </summary>
        public string return_ErrorMessage { get { return _Variables.static_ErrorMessage; } }
        public string return_ErrorStackTrace { get { return _Variables.static_ErrorStackTrace; } }

        public string return_PlugInType { get { return _Variables.static_PlugInType; } }
        public string return_PlugInName
        {
            get
            {
                // GetText is called with the key "plugin.Name", the namespace "briraRo.exam" and
                // the stored name. The result is compared with the language library's not-found
                // marker. If a translation exists, GetText runs a second time and its text is
                // returned. Otherwise the stored "briraRo Exam" is returned.
                if (private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                    return private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                else
                    return _Variables.static_PlugInName;
            }
        }
        public string return_PlugInShortDescription { get { return _Variables.static_PlugInShortDescription; } }
        public string return_PlugInDescription { get { return _Variables.static_PlugInDescription; } }
        public string return_PlugInVersion { get { return _Variables.static_PlugInVersion; } }
        public bool return_IsStandalone { get { return _Variables.static_IsStandalone; } }

        /// <summary>
        /// The connection type and data object are only stored; clsData stays null until the host
        /// assigns it.
        /// </summary>
        public clsEnums.ConnectionTypes input_ConnectionType { set { _Variables.static_ConnectionType = value; } }
        public clsData input_clsData { set { _Variables.static_clsData = value; } }
        /// <summary>
        /// Unlike the other setters, this writes to briraRo.data._Variables rather than to this
        /// namespace's _Variables.
        /// </summary>
        public string input_PlugInDatabase { set { briraRo.data._Variables.static_Database = value; } }

        public string input_PlugInHostApplication { set { _Variables.static_PlugInHostApplication = value; } }
        /// <summary>
        /// Replaces the culture name captured when _Variables was first initialized.
        /// </summary>
        public string input_PlugInCulture { set { _Variables.static_PlugInCulture = value; } }

        public Bitmap return_PlugInImage { get { return _Variables.static_PlugInImage; } }
        public string return_PlugInParentName { get { return _Variables.static_PlugInParentName; } }
        public string return_PlugInParentKey { get { return _Variables.static_PlugInParentKey; } }
        public string return_PlugInMainGroupName
        {
            get
            {
                // Works the same way as return_PlugInName, using the key "plugin.GroupName" and
                // falling back to "briraRo".
                if (private_clsLanguages.GetText("plugin.GroupName", _Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                    return private_clsLanguages.GetText("plugin.GroupName", _Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName);
                else
                    return _Variables.static_PlugInMainGroupName;
            }
        }
        public string return_PlugInMainGroupKey { get { return _Variables.static_PlugInMainGroupKey; } }
        public string return_PlugInMainIcon { get { return _Variables.static_PlugInMainIcon; } }
        public string return_PlugInShortcut { get { return _Variables.static_PlugInShortcut; } }
        /// <summary>
        /// These values are returned as stored: false for AppDomain loading and 2 for the window
        /// count.
        /// </summary>
        public bool return_PlugInLoadInAppDomain { get { return _Variables.static_PlugInLoadInAppDomain; } }
        public int return_PlugInMaxWindowCount { get { return _Variables.static_PlugInMaxWindowCount; } }

        #endregion ExternalExportParameters

        #region Methods

        /// <summary>
        /// Creates the exam selection form, tags it with the current plugin key, attaches it to the
        /// MDI container if one is set, and shows it non-modally, so the method returns as soon as
        /// the form is displayed.
        /// </summary>
        public void Load()
        {
            //
            // Start Methode
            // Wird von der BasisSoftware aufgerufen
            //

            //
            // Variablen deklarieren
            //
            bradavel.languages.foundation.clsLanguages myLanguages = new bradavel.languages.foundation.clsLanguages();

            //
            // Plugin-Startformular laden
            //
            briraRo.windows.forms.frmExamSelect myForm = new briraRo.windows.forms.frmExamSelect();
            // The key is copied at this moment, so a key the host assigns after Load does not
            // reach this form; if none was set, the tag is "briraRo.exam".
            myForm.Tag = _Variables.static_PlugInKey;
            if (_Variables.static_MDIContainer != null)
                myForm.MdiParent = _Variables.static_MDIContainer;
            // Show rather than ShowDialog, so each call to Load opens one more form without
            // waiting for the previous one to close.
            myForm.Show();
        }

        /// <summary>
        /// Does nothing; forms opened by Load stay open after this call.
        /// </summary>
        public void Close()
        {
        }

        #endregion Methods
    }

    /// <summary>
    /// Holds all plugin state as public static fields, initialized once per AppDomain when the type
    /// is first used and shared by every clsStart instance.
    /// </summary>
    public class _Variables
    {
        //
        // Grundsätzliche Informationen zum Plugin
        //
        public static string static_ApplicationPath = "";
        public static string static_PlugInPath = "";
        public static string static_PlugInFileName = "";
        public static string static_PlugInFileNamePath = "";
        /// <summary>
        /// Also serves as the default tag for forms opened by Load until the host sets
        /// input_PlugInKey.
        /// </summary>
        public static string static_PlugInKey = "briraRo.exam";

        //
        // Informationen für die Plugin-Verwaltung
        //
        public static string static_PlugInType = "WINDOWS";
        public static string static_PlugInName = "briraRo Exam";
        public static string static_PlugInShortDescription = "";
        public static string static_PlugInDescription = "";
        /// <summary>
        /// Read from the executing assembly's version metadata at type initialization and then
        /// returned unchanged.
        /// </summary>
        public static string static_PlugInVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public static bool static_IsStandalone = false;
        public static bool static_PlugInLoadInAppDomain = false;
        public static string static_ErrorMessage = "";
        public static string static_ErrorStackTrace = "";
        public static string static_PlugInHostApplication = "";

        /// <summary>
        /// Captures the culture name current on the thread that first touches _Variables;
        /// input_PlugInCulture can overwrite it.
        /// </summary>
        public static string static_PlugInCulture = System.Globalization.CultureInfo.CurrentCulture.Name;

        //
        // Informationen die das Plugin für die Menüführung der Plugin-Verwaltung braucht
        //
        public static Bitmap static_PlugInImage = briraRo.resources.images.common.briraRo_exam;
        public static string static_PlugInParentName = "";
        public static string static_PlugInParentKey = "";
        public static string static_PlugInMainGroupName = "briraRo";
        public static string static_PlugInMainGroupKey = "briraRo";
        public static string static_PlugInMainIcon = "";
        /// <summary>
        /// Returned to the host as a plain string.
        /// </summary>
        public static string static_PlugInShortcut = "CTRL+R";
        public static int static_PlugInMaxWindowCount = 2;
        // ----------------------------------------------------------------------

        //
        // Informationen für die Steuerung des Plugins
        //
        public static clsEnums.ConnectionTypes static_ConnectionType;
        public static clsData static_clsData;

        /// <summary>
        /// Stays null unless the host sets input_MDIContainer; Load tests it before assigning
        /// MdiParent.
        /// </summary>
        public static frmMain static_MDIContainer;

        // ----------------------------------------------------------------------

        //
        // Sprachinformationen
        //
        public static string static_LanguageNamespace = "briraRo.exam";
    }
}

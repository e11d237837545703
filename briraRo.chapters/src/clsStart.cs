using System;
using System.Drawing;
using bradavel.windows.interfaces;
using bradavel.data.interfaces;
using bradavel.foundation.interfaces;
using bradavel.data;
using bradavel.data.enums;
using bradavel.windows.forms.foundation;

//
// Dateibeschreibung:   Standart Schnittstelle um das Plugin zu initialisieren
//
namespace briraRo.chapters
{
    /// <summary>
    /// Dateibeschreibung:   Standart Schnittstelle um das Plugin zu initialisieren
    /// </summary>
    public class clsStart : MarshalByRefObject, clsPlugInInterfaceStandard, clsPlugInInterfaceBaseData, clsPlugInInterfaceBase
    {
        #region myVariables

        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();

        #endregion myVariables

        #region ExternalInputpParameters

        public string input_ApplicationPath { set { _Variables.static_ApplicationPath = value; } }
        public string input_PlugInPath { set { _Variables.static_PlugInPath = value; } }
        public string input_PlugInFileName { set { _Variables.static_PlugInFileName = value; } }
        public string input_PlugInFileNamePath { set { _Variables.static_PlugInFileNamePath = value; } }
        public frmMain input_MDIContainer { set { _Variables.static_MDIContainer = value; } }
        public string input_PlugInKey { get { return _Variables.static_PlugInKey; } set { _Variables.static_PlugInKey = value; } }

        #endregion ExternalInputpParameters

        #region ExternalExportParameters

        public string return_PlugInName
        {
            get
            {
                if (private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                    return private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                else
                    return _Variables.static_PlugInName;
            }
        }
        public bool return_IsStandalone { get { return _Variables.static_IsStandalone; } }

        public clsEnums.ConnectionTypes input_ConnectionType { set { _Variables.static_ConnectionType = value; } }
        public clsData input_clsData { set { _Variables.static_clsData = value; } }
        /// <summary>
        /// The database name goes into the data layer's own _Variables, not this plugin's, so data
        /// code reads it from there.
        /// </summary>
        public string input_PlugInDatabase { set { briraRo.data._Variables.static_Database = value; } }

        public string input_PlugInHostApplication { set { _Variables.static_PlugInHostApplication = value; } }
        public string input_PlugInCulture { set { _Variables.static_PlugInCulture = value; } }

        public Bitmap return_PlugInImage { get { return _Variables.static_PlugInImage; } }
        public string return_PlugInParentName { get { return _Variables.static_PlugInParentName; } }
        public string return_PlugInParentKey { get { return _Variables.static_PlugInParentKey; } }
        public string return_PlugInMainGroupName
        {
            get
            {
                if (private_clsLanguages.GetText("plugin.GroupName", _Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                    return private_clsLanguages.GetText("plugin.GroupName", _Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName);
                else
                    return _Variables.static_PlugInMainGroupName;
            }
        }
        public string return_PlugInMainGroupKey { get { return _Variables.static_PlugInMainGroupKey; } }
        public string return_PlugInMainIcon { get { return _Variables.static_PlugInMainIcon; } }
        public string return_PlugInShortcut { get { return _Variables.static_PlugInShortcut; } }
        public bool return_PlugInLoadInAppDomain { get { return _Variables.static_PlugInLoadInAppDomain; } }
        public int return_PlugInMaxWindowCount { get { return _Variables.static_PlugInMaxWindowCount; } }

        #endregion ExternalExportParameters

        #region Methods

        /// <summary>
        /// Called by the host to start the plugin: opens the start window, as a child of the host's
        /// main window when there is one.
        /// </summary>
        public void Load()
        {
            //
            // Plugin-Startformular laden
            //
            briraRo.chapters.forms.frmStart myForm = new briraRo.chapters.forms.frmStart();
            myForm.Tag = _Variables.static_PlugInKey;
            if (_Variables.static_MDIContainer != null)
                myForm.MdiParent = _Variables.static_MDIContainer;
            myForm.Show();
        }

        public void Close()
        {
        }

        #endregion Methods
    }
}

/*
 * Lets a host load this reporting component as a plug-in and describe it. Each property forwards
 * to static fields in _Variables and related classes, so the values are shared by all code in the
 * plug-in rather than held per instance. Load reads the key and the parent window set through
 * these properties, so they must be written before it is called. It then builds the reporting
 * object and shows the start form. Deriving from MarshalByRefObject lets a host in another
 * application domain call it through a proxy.
 */
using System;

namespace bradavel.reporting
{
    public class clsStart : MarshalByRefObject,
                            bradavel.windows.interfaces.clsPlugInInterfaceStandard
    {
        #region "Properties"

        public string input_ApplicationPath  { set { _Variables.static_ApplicationPath = value; } }
        public string input_PlugInPath { set { _Variables.static_PlugInPath = value; } }
        public string input_PlugInFileName { set { _Variables.static_PlugInFileName = value; } }
        public string input_PlugInFileNamePath { set { _Variables.static_PlugInFileNamePath = value; } }
        public bradavel.windows.forms.foundation.frmMain input_MDIContainer { set { _Variables.static_MDIContainer = value; } }
        /// <summary>
        /// The key is the only input that can also be read back, and Load copies it onto the form's
        /// Tag, so it should be set before Load runs.
        /// </summary>
        public string input_PlugInKey { get { return _Variables.static_PlugInKey; } set { _Variables.static_PlugInKey = value; } }
        public string return_ErrorMessage { get { return _Variables.static_ErrorMessage; } }
        public string return_ErrorStackTrace { get { return _Variables.static_ErrorStackTrace; } }
        public string return_PlugInType { get { return _Variables.static_PlugInType; } }
        /// <summary>
        /// GetText is given the key, the language namespace and the stored name. If the text it
        /// returns differs from the not-found marker, that translation is returned; otherwise the
        /// stored name is. On the translated path the lookup runs twice.
        /// </summary>
        public string return_PlugInName { get { if (private_clsLanguages.GetText("plugin.Name", reporting.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInName) != languages.foundation._Variables.static_LanguageNotFoundText) { return private_clsLanguages.GetText("plugin.Name", reporting.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInName); } else { return _Variables.static_PlugInName; } } }
        public string return_PlugInShortDescription { get { return _Variables.static_PlugInShortDescription; } }
        public string return_PlugInDescription { get { return _Variables.static_PlugInDescription; } }
        public string return_PlugInVersion { get { return _Variables.static_PlugInVersion; } }
        public bool return_IsStandalone { get { return _Variables.static_IsStandalone; } }

        public bradavel.data.enums.clsEnums.ConnectionTypes input_ConnectionType { set { _Variables.static_ConnectionType = value; } }
        public bradavel.data.clsData input_clsData { set { _Variables.static_clsData = value; } }
        /// <summary>
        /// The working database name and the original copy both receive the same value, so the
        /// original keeps exactly what the host supplied.
        /// </summary>
        public string input_PlugInDatabase { set { reporting.data._Variables.static_Database = value; reporting.data._Variables.static_DatabaseOriginal = value; } }

        public string input_PlugInHostApplication { set { _Variables.static_PlugInHostApplication = value; } }

        public string input_PlugInCulture { set { _Variables.static_PlugInCulture = value; } }

        public System.Drawing.Bitmap return_PlugInImage { get { return _Variables.static_PlugInImage; } }
        public string return_PlugInParentName { get { return _Variables.static_PlugInParentName; } }
        public string return_PlugInParentKey { get { return _Variables.static_PlugInParentKey; } }
        /// <summary>
        /// This uses the same lookup as the plug-in name, with the group-name key and the stored
        /// group name as the default.
        /// </summary>
        public string return_PlugInMainGroupName { get { if (private_clsLanguages.GetText("plugin.GroupName", reporting.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName) != languages.foundation._Variables.static_LanguageNotFoundText) { return private_clsLanguages.GetText("plugin.GroupName", reporting.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName); } else { return _Variables.static_PlugInMainGroupName; } } }
        public string return_PlugInMainGroupKey { get { return _Variables.static_PlugInMainGroupKey; } }
        public string return_PlugInMainIcon { get { return _Variables.static_PlugInMainIcon; } }
        public string return_PlugInShortcut { get { return _Variables.static_PlugInShortcut; } }
        public bool return_PlugInLoadInAppDomain { get { return _Variables.static_PlugInLoadInAppDomain; } }
        public int return_PlugInMaxWindowCount { get { return _Variables.static_PlugInMaxWindowCount; } }

        #endregion


        /// <summary>
        /// Each instance holds its own language object, and both translated getters use it.
        /// </summary>
        private languages.foundation.clsLanguages private_clsLanguages = new languages.foundation.clsLanguages();

        /// <summary>
        /// Opens the start form. The reporting object every handler of the form works through is
        /// created here, on the host's current connection.
        /// </summary>
        public void Load()
        {
            // The field is passed by ref, so the constructor works on the shared static field
            // itself rather than on a copy of its value. Each call to Load replaces
            // current_clsReporting.
            reporting.data._Variables.current_clsReporting = new reporting.data.clsReporting(ref bradavel.data._Variables.current_clsData);

            forms.frmStart ofrmStart = new forms.frmStart();
            // The key on the Tag lets the host tell which plug-in owns the window.
            ofrmStart.Tag = _Variables.static_PlugInKey;

            // Without a parent window the form opens as a top-level window.
            if (_Variables.static_MDIContainer != null)
            {
                ofrmStart.MdiParent = _Variables.static_MDIContainer;
            }

            // Show is non-modal, so Load returns while the form stays open.
            ofrmStart.Show();
        }
        
        /// <summary>
        /// Close does no work, so the form and the reporting object remain as Load left them.
        /// </summary>
        public void Close()
        {
        }
    }
}

/*
 * Acts as the plug-in entry point that a host drives through its interface properties. The host's
 * input_ setters store values into the static fields of _Variables, and the return_ getters read
 * those fields back, with the name and group name passed through a language lookup first. Load
 * then builds a frmProcessing window, titles it with the localised name and version, and attaches
 * it to the host's MDI container when one has been set. Deriving from MarshalByRefObject lets a
 * host in another application domain call the object through a proxy instead of a copy.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using bradavel.windows.forms.foundation;
using bradavel.data.enums;
using bradavel.languages.foundation;
using bradavel.processing.windows.forms;
using bradavel.processing.foundation;

namespace bradavel.processing
{
    #region Define Class ClsStart

    public class clsStart : MarshalByRefObject, bradavel.windows.interfaces.clsPlugInInterfaceStandard, bradavel.data.interfaces.clsPlugInInterfaceBaseData, bradavel.foundation.interfaces.clsPlugInInterfaceBase
    {
        /// <summary>
        /// Used only by the localised getters return_PlugInName and return_PlugInMainGroupName.
        /// </summary>
        private clsLanguages private_clsLanguages = new clsLanguages();

        #region Define Input Variables

        /// <summary>
        /// These setters are write-only and store into statics, so the values reach every instance,
        /// including the fresh clsStart that Load creates to read the name.
        /// </summary>
        public string input_ApplicationPath { set { _Variables.static_ApplicationPath = value; } }
        public string input_PlugInPath { set { _Variables.static_PlugInPath = value; } }
        public string input_PlugInFileName { set { _Variables.static_PlugInFileName = value; } }
        public string input_PlugInFileNamePath { set { _Variables.static_PlugInFileNamePath = value; } }
        public frmMain input_MDIContainer { set { _Variables.static_MDIContainer = value; } }
        
        #endregion

        #region Define Return Variables

        public string return_ErrorMessage { get { return _Variables.static_ErrorMessage; } }
        public string return_ErrorStackTrace { get { return _Variables.static_ErrorStackTrace; } }

        #endregion

        #region Define Return Plug-In Variables

        /// <summary>
        /// Unlike its neighbours, this property can also be set, and Load tags the form with
        /// whatever value it currently holds.
        /// </summary>
        public string input_PlugInKey { get { return _Variables.static_PlugInKey; } set { _Variables.static_PlugInKey = value; } }
        public string return_PlugInType { get { return _Variables.static_PlugInType; } }
        /// <summary>
        /// GetText is called once to test the result against the library's not-found text, and
        /// called again to return it. If the key is not found, the plain static name, "Example
        /// Processing", is returned instead.
        /// </summary>
        public string return_PlugInName
        {
            get
            {
                if (this.private_clsLanguages.GetText("plugin.Name", processing.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                {
                    return this.private_clsLanguages.GetText("plugin.Name", processing.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                }
                else
                {
                    return _Variables.static_PlugInName;
                }
            }
        }
        public string return_PlugInShortDescription { get { return _Variables.static_PlugInShortDescription; } }
        public string return_PlugInDescription { get { return _Variables.static_PlugInDescription; } }
        public string return_PlugInVersion { get { return _Variables.static_PlugInVersion; } }
        public Bitmap return_PlugInImage { get { return _Variables.static_PlugInImage; } }
        public string return_PlugInParentName { get { return _Variables.static_PlugInParentName; } }
        public string return_PlugInParentKey { get { return _Variables.static_PlugInParentKey; } }
        /// <summary>
        /// Follows the same lookup-then-fallback pattern as return_PlugInName, with the key
        /// plugin.GroupName and the static group name as the fallback.
        /// </summary>
        public string return_PlugInMainGroupName
        {
            get
            {
                if (this.private_clsLanguages.GetText("plugin.GroupName", processing.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                {
                    return this.private_clsLanguages.GetText("plugin.GroupName", processing.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName);
                }
                else
                {
                    return _Variables.static_PlugInMainGroupName;
                }
            }
        }
        public string return_PlugInMainGroupKey { get { return _Variables.static_PlugInMainGroupKey; } }
        public string return_PlugInMainIcon { get { return _Variables.static_PlugInMainIcon; } }
        public string return_PlugInShortcut { get { return _Variables.static_PlugInShortcut; } }
        public bool return_IsStandalone { get { return _Variables.static_IsStandalone; } }
        public bool return_PlugInLoadInAppDomain { get { return _Variables.static_PlugInLoadInAppDomain; } }
        public int return_PlugInMaxWindowCount { get { return _Variables.static_PlugInMaxWindowCount; } }

        #endregion

        #region Define Database Variables

        public clsEnums.ConnectionTypes input_ConnectionType { set { _Variables.static_ConnectionType = value; } }
        public bradavel.data.clsData input_clsData { set { _Variables.static_clsData = value; } }
        /// <summary>
        /// The setter has an empty body, so the value assigned here is not stored anywhere.
        /// </summary>
        public string input_PlugInDatabase { set {} }
        public string input_PlugInHostApplication { set { _Variables.static_PlugInHostApplication = value; } }
        public string input_PlugInCulture { set { _Variables.static_PlugInCulture = value; } }
        
        #endregion
        
        #region Define Starting Procedures

        #region Load

        public void Load()
        {
            // A separate language instance resolves the shared global.Version text, which comes
            // from the foundation namespace and not from the plug-in's own namespace.
            clsLanguages _clsLanguages = new clsLanguages();

            frmProcessing frmProcessing = new frmProcessing();
            frmProcessing.Tag = _Variables.static_PlugInKey;

            // GetUpperBound(0) on MdiChildren is the child count minus one, so adding one gives
            // the number of children already open. The count is taken before MdiParent is set on
            // the next line, so it excludes this form. For example, with two existing children the
            // title ends in (#2), and with none it ends in (#0). The count covers every child of
            // the container, not just this plug-in's windows.
            if (_Variables.static_MDIContainer != null) { frmProcessing.Text = new clsStart().return_PlugInName + " " + _clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + _Variables.static_PlugInVersion + " (#" + System.Convert.ToString(System.Convert.ToInt32(_Variables.static_MDIContainer.MdiChildren.GetUpperBound(0).ToString()) + 1) + ")"; }
            else { frmProcessing.Text = new clsStart().return_PlugInName + " " + _clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + _Variables.static_PlugInVersion; }
            // Without a container the form opens as a normal top-level window.
            if (_Variables.static_MDIContainer != null) { frmProcessing.MdiParent = _Variables.static_MDIContainer; }
            frmProcessing.Show();
        }
        

        #endregion

        #region Close

        /// <summary>
        /// Close has an empty body, so a call to it does nothing.
        /// </summary>
        public void Close() {}

        #endregion
        
        #endregion       
    }
    #endregion
}

using System;
using System.Drawing;
using System.Windows.Forms;

using bradavel.data;
using bradavel.data.interfaces;
using bradavel.data.enums;
using bradavel.foundation.interfaces;
using bradavel.languages.foundation;
using bradavel.windows.forms.foundation;
using bradavel.windows.interfaces;
using bradavel.users.data;
using bradavel.users.data.entities;
using bradavel.users.foundation;
using bradavel.users.forms;

namespace bradavel.users
{

    /// <summary>
    /// MarshalByRefObject lets the host reach this object across an AppDomain boundary, which
    /// return_PlugInLoadInAppDomain relies on. All state lives in static _Variables fields, so
    /// every instance of this class in the same AppDomain shares the same settings.
    /// </summary>
    public class clsStart : MarshalByRefObject, clsPlugInInterfaceStandard, clsPlugInInterfaceBaseData, clsPlugInInterfaceBase
    {

        /// <summary>
        /// Kept for the lifetime of this object and shared by the translated getters. Load creates
        /// its own separate instance.
        /// </summary>
        clsLanguages private_clsLanguages = new clsLanguages();

        // Standard

        /** <summary>
         *  Sets variable ApplicationPath in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symClient will build a container that is reused, assign properties, then this property's setter
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public String input_ApplicationPath
        {
            set
            {
                // The setters only store values in statics and check nothing, so null or empty
                // paths are accepted here and only surface when they are used.
                _Variables.static_ApplicationPath = value;
            }
        }

        /** <summary>
         *  Sets variable input_PlugInPath in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symClient will build a container that is reused, assign properties, then this property's setter
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public String input_PlugInPath
        {
            set
            {
                _Variables.static_PlugInPath = value;
            }
        }

        /** <summary>
         *  Sets variable input_PlugInFileName in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symClient will build a container that is reused, assign properties, then this property's setter
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public String input_PlugInFileName
        {
            set
            {
                _Variables.static_PlugInFileName = value;
            }
        }

        /** <summary>
         *  Sets variable input_PlugInFileNamePath in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symClient will build a container that is reused, assign properties, then this property's setter
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public String input_PlugInFileNamePath
        {
            set
            {
                _Variables.static_PlugInFileNamePath = value;
            }
        }

        /** <summary>
         *  Sets variable MDIContainer in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symClient will build a container that is reused, then this property's setter sets the container.
         *  Be sure NOT to call this method AFTER open this plugin, since the plugin needs the container first (TRUE FOR ANY CONTAINER)
         *  </summary>
         */
        public frmMain input_MDIContainer
        {
            set
            {
                // Load reads this value only when it runs, so changing the container afterwards
                // has no effect on windows already shown.
                _Variables.static_MDIContainer = value;
            }
        }

        /** <summary>
         *  
         *  Input and Output properties
         *
         *
         *  Sets variable PlugInKey in clsVariables from a project, in case symclient is not used to load this.
         *  Normally symclient will use its own keys when loading PlugIns
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  
         *  </summary>
         */
        public String input_PlugInKey
        {
            get
            {
                return _Variables.static_PlugInKey;
            }
            set
            {
                // Load copies this key onto each new form's Tag when it runs, so a later change
                // does not update forms already open.
                _Variables.static_PlugInKey = value;
            }
        }
        /** <summary>
         *  Gets variable ErrorMessage in clsVariables.
         *  It's normally set whenever an error occurs.
         *  ErrorMessage, ErrorStackTrace, ErrorPossibleSolution, 
         *  ErrorMessageLocalizedText, ErrorStackTraceLocalizedText, and ErrorPossibleSolutionLocalizedText
         *  should be always used together either as is here or you may use message boxes following a predictable work flow:
         *  You may use the (ErrorMessage and ErrorStackTrace) OR the (ErrorMessageLocalizedText and ErrorStackTraceLocalizedText) properties, with or without ErrorPossibleSolution
         *  This way when a developer connects to your plugin, he may use a predefined work flow of events to get to any of your error variables at anytime,
         *  when your plugin is in that event.
         *  Though this is not required, it is recommended.
         *  </summary>
         */
        public String return_ErrorMessage
        {
            get
            {
                return _Variables.static_ErrorMessage;
            }
        }

        /** <summary>
         *  Gets variable ErrorStackTrace in clsVariables.
         *  Check return_ErrorMessage for more information.
         *  </summary>
         */
        public String return_ErrorStackTrace
        {
            get
            {
                return _Variables.static_ErrorStackTrace;
            }
        }

        /** <summary>
         *  Gets variable PlugInType in clsVariables.
         *  The PlugInType is normally set on the initial symclient plugin setup, 
         *  and is made public read only after it's been set.
         *  If you wish to make your own PlugInType, you may notify the symclient application at the moment of load.
         *  </summary>
         */
        public String return_PlugInType
        {
            get
            {
                return _Variables.static_PlugInType;
            }
        }

        /** <summary>
         *  Gets variable PlugInName in clsVariables.
         *  The PlugInName is normally set on the initial symclient plugin, making public the name initially set on this plugin.
         *  Application using this variable might have its own name for the plugin, so use with caution
         *  </summary>
         */
        public String return_PlugInName
        {
            get
            {
                // The translation lookup runs twice when it succeeds, once to test against the
                // not-found marker and once to return it. If the translation is missing, the raw
                // static_PlugInName is returned, which is also the default passed to GetText.
                if (private_clsLanguages.GetText("plugin.Name", bradavel.users.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                {
                    return private_clsLanguages.GetText("plugin.Name", bradavel.users.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                }
                // Returned when GetText yields the shared not-found text, so the host always gets
                // a name even without language resources.
                return _Variables.static_PlugInName;
            }
        }

        /** <summary>
         *  Gets variable PlugInShortDescription in clsVariables
         *  The PlugInShortDescription is normally set on the initial symclient plugin, making public the short description initially sehoort on this plugin.
         *  Application using this variable might have its own ShortDescription for the plugin, so use with caution
         *  </summary>
         */
        public String return_PlugInShortDescription
        {
            get
            {
                return _Variables.static_PlugInShortDescription;
            }
        }

        /** <summary>
         *  Gets variable PlugInDescription in clsVariables
         *  The PlugInDescription is normally set on the initial symclient plugin, making public the description initially sehoort on this plugin.
         *  Application using this variable might have its own Description for the plugin, so use with caution
         *  </summary>
         */
        public String return_PlugInDescription
        {
            get
            {
                return _Variables.static_PlugInDescription;
            }
        }

        /** <summary>
         *  Gets variable PlugInVersion in clsVariables
         *  The PlugInVersion is normally set on the initial symclient plugin and gets checked against the server once in a while to check update
         *  </summary>
         */
        public String return_PlugInVersion
        {
            get
            {
                return _Variables.static_PlugInVersion;
            }
        }

        /** <summary>
        *  Gets whether PlugIn is STANDALONE or NOT
        *  </summary>
        */
        public Boolean return_IsStandalone
        {
            get
            {
                return _Variables.static_IsStandalone;
            }
        }

        /** <summary>
         *  Sets variable ConnectionType in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symclient will use its own clsData object, so use this property with cation, or you might load a different database
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public clsEnums.ConnectionTypes input_ConnectionType
        {
            set
            {
                _Variables.static_ConnectionType = value;
            }
        }

        /** <summary>
         *  Sets variable clsData in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symclient will use its own clsData object, so use this property with cation, or you might load a different database
         *  BE SURE TO SET THIS BEFORE CALLING the Load method, if so, since it may be used there!
         *  </summary>
         */
        public clsData input_clsData
        {
            set
            {
                // static_ClsData is not what Load uses to build the entity context; that comes
                // from bradavel.data._Variables.current_clsData.
                _Variables.static_clsData = value;
            }
        }

        /** <summary>
         *  Sets variable PlugInDatabase in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symclient will use its own clsData object, so use this property with cation, or you might load a different database
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public String input_PlugInDatabase
        {
            set
            {
                // Both the working database and the original copy are set to the same value;
                // anything that later changes static_Database can compare against or restore from
                // static_DatabaseOriginal.
                bradavel.users.data._Variables.static_Database = value;
                bradavel.users.data._Variables.static_DatabaseOriginal = value;
            }
        }

        /** <summary>
         *  Sets variable PlugInHostApplication in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symclient will set this property on plugin load
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public string input_PlugInHostApplication
        {
            set
            {
                _Variables.static_PlugInHostApplication = value;
            }
        }

        /** <summary>
         *  Sets variable PlugInCulture in clsVariables from a project, in case symClient is not used to load this.
         *  Normally symclient will set this property on plugin load
         *  BE SURE TO SET THIS BEFORE CALLING the Load method since it may be used there!
         *  </summary>
         */
        public string input_PlugInCulture
        {
            set
            {
                _Variables.static_PlugInCulture = value;
            }
        }

        /** <summary>
         *  Gets variable PlugInImage in clsVariables.
         *  The PlugInImage is normally set on the initial symclient plugin, making public the Image initially set on this plugin
         *  Application using this variable might have its own image for the plugin, so use with caution
         *  </summary>
         */
        public Bitmap return_PlugInImage
        {
            get
            {
                return _Variables.static_PlugInImage;
            }
        }

        /** <summary>
         *  Gets variable PlugInParentName in clsVariables. The PlugIn parent name, for menumanagement purpouse is relative to the host application
         *  </summary>
         */
        public string return_PlugInParentName
        {
            get
            {
                return _Variables.static_PlugInParentName;
            }
        }

        /** <summary>
         *  Gets variable PlugInParentKey in clsVariables. The PlugIn parent key, for menumanagement purpouse is relative to the host application
         *  </summary>
         */
        public string return_PlugInParentKey
        {
            get
            {
                return _Variables.static_PlugInParentKey;
            }
        }

        /** <summary>
         *  Gets variable PlugInMainGroupName in clsVariables. The PlugIn main group name, for menu management purpouse is relative to the host application
         *  </summary>
         */
        public string return_PlugInMainGroupName
        {
            get
            {
                // Same lookup pattern as return_PlugInName, using the plugin.GroupName key and
                // falling back to the untranslated main group name.
                if (private_clsLanguages.GetText("plugin.GroupName", bradavel.users.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
                {
                    return private_clsLanguages.GetText("plugin.GroupName", bradavel.users.foundation._Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName);
                }
                // Returned when GetText yields the shared not-found text.
                return _Variables.static_PlugInMainGroupName;
            }
        }

        /** <summary>
         *  Gets variable PlugInMainGroupKey in clsVariables, The PlugIn main group key, for menumanagement purpouse is relative to the host application
         *  </summary>
         */
        public string return_PlugInMainGroupKey
        {
            get
            {
                return _Variables.static_PlugInMainGroupKey;
            }
        }

        /** <summary>
         *  Gets variable PlugInMainIcon in clsVariables. The PlugIn main icon, for menu management purpouse is relative to the host application
         *  </summary>
         */
        public string return_PlugInMainIcon
        {
            get
            {
                return _Variables.static_PlugInMainIcon;
            }
        }

        /** <summary>
         *  Gets variable PlugInShortcut in clsVariables. The PlugIn shortcut, for menumanagement purpouse is relative to the host application
         *  </summary>
         */
        public string return_PlugInShortcut
        {
            get
            {
                return _Variables.static_PlugInShortcut;
            }
        }

        /** <summary>
         *  Gets variable PlugInLoadInAppDomain in clsVariables. Makes the plugin loadable in it's own appdomain
         *  to make it unloadable. Plugin will be Marshalable (must inherit from MarshalByRefObject).
         *  This would be required if a plugin needs to be updated while everything else is running
         *  Silent plugin won't be loaded in its own domain.
         *  Dedicated Applications should also avoid this option
         *  </summary>
         */
        public Boolean return_PlugInLoadInAppDomain
        {
            get
            {
                return _Variables.static_PlugInLoadInAppDomain;
            }
        }

        /** <summary>
         *  Gets variable PlugInMaxWindowCount in clsVariables. Controls how many windows loadable from the same plugin instance
         *  a plugin can load at once (before reaching plugin is limit).
         *  To load multiple instances of this plugin, implement a loop that gets this variable's value to
         *  control how many times a plugin gets loaded. 
         *  If set to zero, no instances allowed, PlugIn might simply create a container (like Favorites)
         *  </summary>
         */
        public int return_PlugInMaxWindowCount
        {
            get
            {
                // The value is only returned; nothing in this class enforces the count when Load
                // is called again, and each call opens another form.
                return _Variables.static_PlugInMaxWindowCount;
            }
        }

        /** <summary>
         *  Loads this plugin. Passes through the following steps
         *  
         *      defines a new instance of the main form, to be shown in the mdi, the only top most window
         *      
         *      creates/updates entity context with current database
         *      
         *  </summary>
         */
        public void Load()
        {
            // This instance is never used within Load.
            clsLanguages lclsLanguages = new clsLanguages();

            frmStart lfrmFormInstance = new frmStart();
            // The plug-in key is stored on the form so the host can tell which plug-in owns each
            // child window; its value is whatever input_PlugInKey held when Load ran.
            lfrmFormInstance.Tag = _Variables.static_PlugInKey;

            // An entity context is built only for the connection type the enum names OBDC; for any
            // other type the context in bradavel.users.data._Variables.static_EntitiesContext is
            // left exactly as it was, so it must already exist or the start form will have no data
            // context.
            if (bradavel.data._Variables.current_clsData.return_ConnectionType == clsEnums.ConnectionTypes.OBDC)
            {
                // The context always uses static_Database, which input_PlugInDatabase sets,
                // together with current_clsData from bradavel.data, not the static_clsData that
                // input_clsData sets. Each call to Load replaces the previous context with a new
                // one.
                bradavel.users.data._Variables.static_EntitiesContext = new Entities(clsConnection.GetEntityConnection(ref bradavel.data._Variables.current_clsData, bradavel.users.data._Variables.static_Database).ConnectionString);
            }

            // With no container the form opens as an ordinary top-level window instead of inside
            // the host, so input_MDIContainer has to be set before Load for the form to be
            // embedded.
            if (_Variables.static_MDIContainer != null)
            {
                // MdiParent must be assigned before Show; the assigned form must be an MDI
                // container or Windows Forms throws here.
                lfrmFormInstance.MdiParent = _Variables.static_MDIContainer;
            }

            lfrmFormInstance.Show();

        }

        /** <summary>
         *  Closes this plugin. Nothing implemented
         *  </summary>
         */
        public void Close()
        {
        }

    }
}

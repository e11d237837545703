using System;
using System.Resources;

using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;

using bradavel.windows;
using bradavel.windows.forms.foundation;
using bradavel.windows.interfaces;

using bradavel.data.interfaces;
using bradavel.data.enums;

using bradavel.foundation.interfaces;

using bradavel.layout.forms;

namespace bradavel.layout
{
	/// <summary>
	/// Entry object the host loads; MarshalByRefObject lets the host call it across an AppDomain
	/// boundary when return_PlugInLoadInAppDomain is true.
	/// </summary>
	public class clsStart: MarshalByRefObject, clsPlugInInterfaceStandard, clsPlugInInterfaceBaseData, clsPlugInInterfaceBase
	{
		#region Default

		public string input_ApplicationPath
		{
			set
			{
				// Input setters only store into shared static state, so every instance of this
				// class sees the last value the host set.
				_Variables.static_ApplicationPath = value;
			}
		}
		public string input_PlugInPath
		{
			set
			{
				_Variables.static_PlugInPath = value;
			}
		}
		public string input_PlugInFileName
		{
			set
			{
				_Variables.static_PlugInFileName = value;
			}
		}
		public string input_PlugInFileNamePath
		{
			set
			{
				_Variables.static_PlugInFileNamePath = value;
			}
		}
		public frmMain input_MDIContainer
		{
			set
			{
				_Variables.static_MDIContainer = value;
			}
		}
		public string input_PlugInKey
		{
			get
			{
				return _Variables.static_PlugInKey;
			}
			set
			{
				_Variables.static_PlugInKey = value;
			}
		}
		public string return_PlugInName
		{
			get
			{
				// The text is looked up twice; a result equal to the language not-found marker
				// means no translation exists, so the untranslated name is returned instead.
				if (private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
				{
					return private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName);
				}else
				{
					return _Variables.static_PlugInName;
				}
			}
		}
		public bool return_IsStandalone
		{
			get
			{
				return _Variables.static_IsStandalone;
			}
		}

		#endregion

		#region Database

		public clsEnums.ConnectionTypes input_ConnectionType
		{
			set
			{
				_Variables.static_ConnectionType = value;
			}
		}

		public bradavel.data.clsData input_clsData
		{
			set
			{
				_Variables.static_clsData = value;
			}
		}

		public string input_PlugInDatabase
		{
			set
			{
				// The plug-in works on layout files only, so the database name is not kept.
			}
		}

		#endregion

		public string input_PlugInHostApplication
		{
			set
			{
				_Variables.static_PlugInHostApplication = value;
			}
		}

		public string input_PlugInCulture
		{
			set
			{
				_Variables.static_PlugInCulture = value;
			}
		}

		#region Plug-in for the menu
		
		public System.Drawing.Bitmap return_PlugInImage
		{
			get
			{
				return _Variables.static_PlugInImage;
			}
		}
		
		public string return_PlugInParentName
		{
			get
			{
				return _Variables.static_PlugInParentName;
			}
		}
		
		public string return_PlugInParentKey
		{
			get
			{
				return _Variables.static_PlugInParentKey;
			}
		}
		
		public string return_PlugInMainGroupName
		{
			get
			{
				// Same fallback as the plug-in name: the group name is translated only when a text
				// exists for the current language namespace.
				if (private_clsLanguages.GetText("plugin.GroupName", _Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName) != bradavel.languages.foundation._Variables.static_LanguageNotFoundText)
				{
					return private_clsLanguages.GetText("plugin.GroupName", _Variables.static_LanguageNamespace, _Variables.static_PlugInMainGroupName);
				}else
				{
					return _Variables.static_PlugInMainGroupName;
				}
			}
		}

		public string return_PlugInMainGroupKey
		{
			get
			{
				return _Variables.static_PlugInMainGroupKey;
			}
		}
		
		public string return_PlugInMainIcon
		{
			get
			{
				return _Variables.static_PlugInMainIcon;
			}
		}
		
		public string return_PlugInShortcut
		{
			get
			{
				return _Variables.static_PlugInShortcut;
			}
		}
		
		public bool return_PlugInLoadInAppDomain
		{
			get
			{
				return _Variables.static_PlugInLoadInAppDomain;
			}
		}

		/// <summary>
		/// Upper limit on start windows the host may open for this plug-in.
		/// </summary>
		public int return_PlugInMaxWindowCount
		{
			get
			{
				return _Variables.static_PlugInMaxWindowCount;
			}
		}

		#endregion

		bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
		public void Load()
		{
			bradavel.layout.forms.frmStart ofrmStart = new bradavel.layout.forms.frmStart();

			// The key on the Tag lets the host tell which plug-in owns the window, for example
			// when counting open windows against return_PlugInMaxWindowCount.
			ofrmStart.Tag = _Variables.static_PlugInKey;

			// Without a parent window the form opens as a top-level window instead of an MDI
			// child.
			if (_Variables.static_MDIContainer != null)
			{
				ofrmStart.MdiParent = _Variables.static_MDIContainer;
			}
			
			ofrmStart.Show();
		}

		/// <summary>
		/// Nothing to release; the host calls this on unload.
		/// </summary>
		public void Close()
		{
		}
	}
}

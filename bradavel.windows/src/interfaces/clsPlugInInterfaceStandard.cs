/*
 * Defines what a Windows plug-in adds on top of the base and data plug-in interfaces. A caller
 * hands it the host application name, culture and main MDI form through write-only properties,
 * reads back its layout details (image, parent and main group names and keys, icon, shortcut,
 * maximum window count), and drives it through Load and Close.
 */
using bradavel.windows.forms.foundation;
using bradavel.data.interfaces;
using System.Drawing;
using bradavel.foundation.interfaces;
using System.Windows.Forms;

namespace bradavel.windows.interfaces
{
    public interface clsPlugInInterfaceStandard : clsPlugInInterfaceBaseData, clsPlugInInterfaceBase
    {
        #region Properties

            #region Input

                string input_PlugInHostApplication { set; }

                string input_PlugInCulture { set; }

                frmMain input_MDIContainer { set; }

            #endregion
    
            #region Layout

                Bitmap return_PlugInImage { get; }

                string return_PlugInParentName { get; }

                string return_PlugInParentKey { get; }

                string return_PlugInMainGroupName { get; }

                string return_PlugInMainGroupKey { get; }

                string return_PlugInMainIcon { get; }

                string return_PlugInShortcut { get; }

                int return_PlugInMaxWindowCount { get; }
            
            #endregion
    
        #endregion


        #region Methods

            #region Layout

                void Load();

                void Close();

            #endregion
    
        #endregion
    }
}

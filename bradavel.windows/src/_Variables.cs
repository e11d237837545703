/*
 * Holds process-wide settings and shared objects for the Windows layer as public static fields:
 * the application context, runtime and error flags, navigation and menu-image options, the
 * password mask character, the layout namespace, interaction and chat check switches with their
 * intervals, and one shared plug-in collection. Any code can read or overwrite these at any time.
 */
using System;
using System.Windows.Forms;
using bradavel.windows.collections;

namespace bradavel.windows
{
    public class _Variables 
    {
        #region static members

            public static ApplicationContext static_ApplicationContext;
                       
        #endregion

        #region static properties

            public static bool static_IsRuntime = false;

            /// <summary>
            /// true == false evaluates to false, so this flag starts off.
            /// </summary>
            public static bool static_AllowNavigationFloatPin = (true == false);

            public static int static_NavigationSplitterWidth = 2;

            public static string static_ToolStripMenuItem_ImagePlatform = "win";

            public static string static_ToolStripMenuItem_ImageColor = "black";

            public static string static_ToolStripMenuItem_ImageSize = "large";

            public static char static_PasswordChar = Convert.ToChar("*");

            public static bool static_ShowError = true;

            /// <summary>
            /// Created once for the whole process; plug-ins added to it are enumerated in the order
            /// they were added.
            /// </summary>
            public static PlugInInterfaceStandard static_PlugInInterfaceStandardCollection = new PlugInInterfaceStandard();

            public static string static_LayoutNamespace = "bradavel.windows";

            public static bool static_CheckForInteraction = true;
            
            public static int static_InteractionCheckInterval = 60000;

            public static bool static_CheckForChatMessages = true;

            public static int static_ChatCheckInterval = 60000;

        #endregion 
    }
}

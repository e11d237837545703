/*
 * Holds one shared layout namespace string in a static field.
 */
using bradavel.windows;
using bradavel.resources;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using System.Windows.Forms;
using bradavel.data;
using bradavel.users.foundation;

namespace bradavel.users.windows
{
    public class _Variables
    {
        public _Variables()
        {
        }

        /// <summary>
        /// Public and not readonly, so any assignment changes the value that every later reader
        /// sees.
        /// </summary>
        public static string static_LayoutNamespace = "bradavel.users";
    }
}

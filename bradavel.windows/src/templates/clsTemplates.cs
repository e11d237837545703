/*
 * Holds only a parameterless constructor, with no state or other behavior.
 */
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinExplorerBar;

namespace bradavel.windows.templates
{
    public class clsTemplates
    {
        #region constructors

            public clsTemplates()
            {
            }

        #endregion
    }
}

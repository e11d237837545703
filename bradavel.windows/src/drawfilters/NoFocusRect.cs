/*
 * Draw filter that claims the before-focus phase of every element and returns true there, marking
 * it handled so the control draws no focus rectangles.
 */
using System.Windows.Forms;
using Infragistics.Win;

namespace bradavel.windows.drawfilters
{
	public class NoFocusRect : Infragistics.Win.IUIElementDrawFilter
    {
        #region IUIElementDrawFilter Members

        public bool DrawElement(Infragistics.Win.DrawPhase drawPhase, ref Infragistics.Win.UIElementDrawParams drawParams)
        {
            return true;
        }

        public DrawPhase GetPhasesToFilter(ref Infragistics.Win.UIElementDrawParams drawParams)
        {
                return DrawPhase.BeforeDrawFocus;
        }

        #endregion
    }



}

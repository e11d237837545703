using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

namespace bradavel.windows.drawfilters
{
	public class TabLineOnly : Infragistics.Win.IUIElementDrawFilter
    {
        /// <summary>
        /// Red holds only until the constructor replaces it with the caller's colour.
        /// </summary>
        private Color private_LineColor = Color.Red;

        public TabLineOnly(Color _LineColor)
        {
            private_LineColor = _LineColor;
        }


        #region IUIElementDrawFilter Members

        /// <summary>
        /// Keeps the element's top-left corner and width and cuts its height to 5, so a 300 by 20
        /// line becomes 300 by 5 before it is filled.
        /// </summary>
        public bool DrawElement(Infragistics.Win.DrawPhase drawPhase, ref Infragistics.Win.UIElementDrawParams drawParams)
        {
            // Set the rectangle height of the Element
            drawParams.Element.Rect = new Rectangle(drawParams.Element.Rect.Location, new Size(drawParams.Element.Rect.Width, 5));
            drawParams.Element.Offset(0, 0);

            // Paint the Element with the line color
            drawParams.Graphics.FillRectangle(new SolidBrush(private_LineColor), drawParams.Element.Rect);

            return false;
        }

        public DrawPhase GetPhasesToFilter(ref Infragistics.Win.UIElementDrawParams drawParams)
        {

            if (drawParams.Element is TabLineUIElement)
            {
                return DrawPhase.AfterDrawFocus;
            }
            else
            {
                return DrawPhase.None;
            }
        }

        #endregion



    }


	public class TabLine : Infragistics.Win.IUIElementDrawFilter
    {

        private Color private_LineColor = Color.Red;

        public TabLine(Color _LineColor)
        {
            private_LineColor = _LineColor;
        }


        #region IUIElementDrawFilter Members

        public bool DrawElement(Infragistics.Win.DrawPhase drawPhase, ref Infragistics.Win.UIElementDrawParams drawParams)
        {

            // Only tab items arrive in this phase, and returning true marks it handled, so their
            // focus rectangle is not drawn; the tab line reaches the other branch after focus
            // drawing.
            if (drawPhase == DrawPhase.BeforeDrawFocus)
            {
                return true;
            }
            else
            {
                // Set the rectangle height of the Element
                drawParams.Element.Rect = new Rectangle(drawParams.Element.Rect.Location, new Size(drawParams.Element.Rect.Width, 1));
                drawParams.Element.Offset(0, 0);

                // Paint the Element with the line color
                drawParams.Graphics.FillRectangle(new SolidBrush(private_LineColor), drawParams.Element.Rect);

                return false;
            }
        }

        public DrawPhase GetPhasesToFilter(ref Infragistics.Win.UIElementDrawParams drawParams)
        {

            // Any element other than these two gets None and is drawn normally.
            if (drawParams.Element is TabLineUIElement)
            {
                return DrawPhase.AfterDrawFocus;
            }
            else if (drawParams.Element is TabItemUIElement)
            {
                return DrawPhase.BeforeDrawFocus;
            }
            else
            {
                return DrawPhase.None;
            }
        }

        #endregion


    }



}

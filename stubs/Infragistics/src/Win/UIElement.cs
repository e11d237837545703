// Stand-in for Infragistics.Win UIElement and draw filters: hit-test elements that the controls build on demand, and the draw-filter interface.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public class UIElement
    {
        private Rectangle rect;

        protected internal UIElement(UIElement parent, Control control, Rectangle rect, object context)
        {
            Parent = parent;
            Control = control;
            this.rect = rect;
            Context = context;
        }

        public UIElement Parent { get; private set; }

        public Control Control { get; private set; }

        internal object Context { get; private set; }

        public Rectangle Rect { get { return rect; } set { rect = value; } }

        public void Offset(int deltaX, int deltaY) { rect.Offset(deltaX, deltaY); }

        /// <summary>The innermost element at the point (client coordinates of the control), or null.</summary>
        public virtual UIElement ElementFromPoint(Point point)
        {
            return rect.Contains(point) ? this : null;
        }

        /// <summary>This element or the nearest one above it that is of the given element type.</summary>
        public UIElement GetAncestor(Type type)
        {
            for (UIElement e = this; e != null; e = e.Parent)
                if (type.IsInstanceOfType(e)) return e;
            return null;
        }

        /// <summary>The object of the given type (row, cell, column, node, item…) that this element or one above it shows.</summary>
        public object GetContext(Type type)
        {
            for (UIElement e = this; e != null; e = e.Parent)
                if (e.Context != null && type.IsInstanceOfType(e.Context)) return e.Context;
            return null;
        }
    }

    /// <summary>Root element of a control: the point is handed to the control's own hit test.</summary>
    internal class ControlUIElement : UIElement
    {
        private readonly Func<UIElement, Point, UIElement> hitTest;

        internal ControlUIElement(Control control, object context, Func<UIElement, Point, UIElement> hitTest)
            : base(null, control, Rectangle.Empty, context)
        {
            this.hitTest = hitTest;
        }

        public override UIElement ElementFromPoint(Point point)
        {
            Rect = Control.ClientRectangle;
            if (!Rect.Contains(point)) return null;
            return hitTest(this, point) ?? this;
        }
    }

    public struct UIElementDrawParams
    {
        internal UIElementDrawParams(UIElement element, Graphics graphics)
        {
            Element = element;
            Graphics = graphics;
        }

        public UIElement Element { get; private set; }

        public Graphics Graphics { get; private set; }
    }

    public interface IUIElementDrawFilter
    {
        DrawPhase GetPhasesToFilter(ref UIElementDrawParams drawParams);

        bool DrawElement(DrawPhase drawPhase, ref UIElementDrawParams drawParams);
    }
}

namespace Infragistics.Win.UltraWinTabs
{
    /// <summary>Element of one tab header.</summary>
    public class TabItemUIElement : UIElement
    {
        internal TabItemUIElement(UIElement parent, Control control, Rectangle rect, object tab) : base(parent, control, rect, tab) { }
    }

    /// <summary>Element of the line under the tab headers.</summary>
    public class TabLineUIElement : UIElement
    {
        internal TabLineUIElement(UIElement parent, Control control, Rectangle rect) : base(parent, control, rect, null) { }
    }
}

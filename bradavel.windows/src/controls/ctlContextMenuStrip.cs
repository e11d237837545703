/*
 * Context menu strip subclass, plus a renderer whose color table reads the selected-item color
 * from the layout store.
 */
using bradavel.layout.windows;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.windows.controls
{
    /// <summary>
    /// context menu strip (for right-mouse clicks)
    /// </summary>
    public class ctlContextMenuStrip : ContextMenuStrip
    {

        public ctlContextMenuStrip() : base(){ }
        public ctlContextMenuStrip(System.ComponentModel.IContainer container) : base(container){ }

    }

    /// <summary>
    /// renderer
    /// </summary>
    public class ContextMenuStripRenderer : ToolStripProfessionalRenderer {
        /// <summary>
        /// Passing this color table to the base constructor makes the renderer draw with the
        /// MenuItemSelected override below.
        /// </summary>
        public ContextMenuStripRenderer() : base(new ContextMenuStripColors()) {
        }
    }

    /// <summary>
    /// colors
    /// </summary>
    public class ContextMenuStripColors : ProfessionalColorTable {
        public override Color MenuItemSelected {
            get {
                clsLayout _Layout = new clsLayout();
                // Each read of the property queries a new clsLayout. The result is cast to Color,
                // so a stored value of another type throws.
                return (Color)_Layout.GetLayout("Default.ContextMenuStrip.HoverColor", Color.Red,bradavel.windows._Variables.static_LayoutNamespace);
            }
        }
    }

}

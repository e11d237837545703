/*
 * Button base class whose SetLayout reads font, flat style, colors and border settings from a
 * layout store, using keys that start with "ctlButton" under the shared layout namespace. Each
 * call is handed the property's current value, and its result is cast back to that property's
 * type.
 */
using bradavel.layout.windows;
using bradavel.resources;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace bradavel.windows.controls.buttons
{
    /// <summary>
    /// Base Button
    /// </summary>
    public class ctlButton : Button
    {

        public ctlButton() { }

        /// <summary>
        /// The constructor does not call this, so callers must invoke it to apply the layout. Each
        /// call creates a new clsLayout.
        /// </summary>
        public void SetLayout() {
            clsLayout _Layout = new clsLayout();
            _Layout.SetFont(this, "ctlButton", bradavel.windows._Variables.static_LayoutNamespace);
            // The cast must match the type stored under each key. A mismatch throws
            // InvalidCastException here and leaves every later property unset.
            this.FlatStyle = (FlatStyle)_Layout.GetLayout("ctlButton.FlatStyle", this.FlatStyle, bradavel.windows._Variables.static_LayoutNamespace);
            this.BackColor = (Color)_Layout.GetLayout("ctlButton.BackColor", this.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            this.ForeColor = (Color)_Layout.GetLayout("ctlButton.ForeColor", this.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            // The value is unboxed to int, so it must be a boxed int, not a long or a string.
            this.FlatAppearance.BorderSize = (int)_Layout.GetLayout("ctlButton.FlatAppearance.BorderSize", this.FlatAppearance.BorderSize, bradavel.windows._Variables.static_LayoutNamespace);
            this.FlatAppearance.BorderColor = (Color)_Layout.GetLayout("ctlButton.FlatAppearance.BorderColor", this.FlatAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            this.FlatAppearance.MouseOverBackColor = (Color)_Layout.GetLayout("ctlButton.FlatAppearance.MouseOverBackColor", this.FlatAppearance.MouseOverBackColor, bradavel.windows._Variables.static_LayoutNamespace);
            this.UseVisualStyleBackColor = (bool)_Layout.GetLayout("ctlButton.UseVisualStyleBackColor", this.UseVisualStyleBackColor, bradavel.windows._Variables.static_LayoutNamespace);

        }
        
    }
    
}

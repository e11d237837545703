/*
 * Panel that draws its own border in a chosen color and width when BorderStyle is FixedSingle.
 * Padding tracks the width on resize, so docked children stay inside the border. SetLayout pulls
 * font, style, colors and width from the layout namespace, each with the current value as
 * fallback.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using bradavel.layout.windows;

namespace bradavel.windows.controls.panels
{
	public class ctlPanel : System.Windows.Forms.Panel
	{
		#region Variables:

		/// <summary>
		/// The default border is transparent, so nothing visible is drawn until a color is set.
		/// </summary>
		private Color _BorderColor = Color.Transparent;
		private int _BorderWidth = 2;

		#endregion

		public ctlPanel()
		{
			// Buffered painting together with ResizeRedraw repaints the whole panel on each
			// resize, so the border follows the edges without leaving trails.
			this.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			this.DoubleBuffered = true;
			this.UpdateStyles();
			this.ResizeRedraw = true;
		}

		#region Properties:

		public Color BorderColor
		{
			get
			{
				return _BorderColor;
			}
			set
			{
				_BorderColor = value;
				this.Invalidate();
			}
		}

		public int BorderWidth
		{
			get
			{
				return _BorderWidth;
			}
			set
			{
				_BorderWidth = value;
				this.Invalidate();
				// A width change affects both the drawn border and the padding, so the panel is
				// repainted and laid out again.
				this.PerformLayout();
			}
		}

		#endregion

		#region Events:

		protected override void OnPaint(PaintEventArgs e)
		{
			// Only the background is painted before the border.
			base.OnPaintBackground(e);

			// Paint border //
			if (BorderStyle == BorderStyle.FixedSingle)
			{
				using (Pen lPen = new Pen(_BorderColor, (float)_BorderWidth))
				{
					Rectangle lDisplayRectangle = this.ClientRectangle;
					// A pen is centred on its line, so the rectangle is pulled in by half the
					// width, using integer division: width 2 gives 1 and width 3 also gives 1.
					lDisplayRectangle.Inflate(-Convert.ToInt32(_BorderWidth / 2), -Convert.ToInt32(_BorderWidth / 2));
					e.Graphics.DrawRectangle(lPen, lDisplayRectangle);
				}
			}
		}

		protected override void OnResize(System.EventArgs e)
		{
			base.OnResize(e);
            // The display area is inset by the border width so children are not drawn beneath
            // the border.
            this.Padding = new Padding(BorderWidth);
		}

		#endregion

		#region Functions:

		public void SetLayout()
		{
			clsLayout lclsLayout = new clsLayout();

			// Set Font from Layout namespace //
			lclsLayout.SetFont(this, "ctlPanel", _Variables.static_LayoutNamespace);

			// Layout settings //
			base.BorderStyle = (BorderStyle)lclsLayout.GetLayout("ctlPanel.BorderStyle", base.BorderStyle, _Variables.static_LayoutNamespace);
			this.BackColor = (Color)lclsLayout.GetLayout("ctlPanel.BackColor", this.BackColor, _Variables.static_LayoutNamespace);
			this.ForeColor = (Color)lclsLayout.GetLayout("ctlPanel.ForeColor", this.ForeColor, _Variables.static_LayoutNamespace);
			this.BorderColor = (Color)lclsLayout.GetLayout("ctlPanel.BorderColor", this.BorderColor, _Variables.static_LayoutNamespace);
			// Going through the properties instead of the fields triggers their repaint and
			// layout.
			this.BorderWidth = (int)lclsLayout.GetLayout("ctlPanel.BorderWidth", this.BorderWidth, _Variables.static_LayoutNamespace);
		}

		#endregion
	}
}

using System.Drawing;
using Infragistics.Win.UltraWinTabControl;
using bradavel.layout.windows;

namespace bradavel.windows.controls
{
	/// <summary>
	/// Tab control whose colours and font come from the layout namespace. Tabs, SharedControlsPage
	/// and MinTabWidth are the tab control's own.
	/// </summary>
	public class ctlTabControl : UltraTabControl
	{
		public ctlTabControl()
		{
		}

		/// <summary>
		/// Each value falls back to the control's current value when the layout has no entry.
		/// </summary>
		public void SetLayout()
		{
			clsLayout lclsLayout = new clsLayout();

			// Set Font from Layout namespace //
			lclsLayout.SetFont(this, "ctlTabControl", _Variables.static_LayoutNamespace);

			// Layout settings //
			this.BackColor = (Color)lclsLayout.GetLayout("ctlTabControl.BackColor", this.BackColor, _Variables.static_LayoutNamespace);
			this.ForeColor = (Color)lclsLayout.GetLayout("ctlTabControl.ForeColor", this.ForeColor, _Variables.static_LayoutNamespace);
		}
	}
}

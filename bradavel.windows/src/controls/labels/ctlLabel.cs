/*
 * Infragistics label that, when running, takes its inner and outer border styles, colors and font
 * from the layout namespace. Each lookup is given the control's current value as its fallback.
 */
using Infragistics.Win;
using Infragistics.Win.Misc;
using bradavel.layout.windows;

namespace bradavel.windows.controls.labels
{
	public class ctlLabel : UltraLabel
	{
		/// <summary>
		/// The field initializer runs before the constructor body, so the check there always sees
		/// true; setting this to false afterwards does not undo the layout already applied.
		/// </summary>
		public bool input_WithSetLayout = true;

		public ctlLabel()
		{
			// Only if runtime with set layout //
			if (input_WithSetLayout && _Variables.static_IsRuntime)
			{
				// SetLayout //
				this.SetLayout();
			}
		}

		public void SetLayout()
		{
			clsLayout lclsLayout = new clsLayout();

			// Special layout settings //
			base.BorderStyleInner = (UIElementBorderStyle)lclsLayout.GetLayout("ctlLabel.BorderStyleInner", base.BorderStyleInner, _Variables.static_LayoutNamespace);
			base.BorderStyleOuter = (UIElementBorderStyle)lclsLayout.GetLayout("ctlLabel.BorderStyleOuter", base.BorderStyleOuter, _Variables.static_LayoutNamespace);

			// Appearance //
			Appearance lAppearance = new Appearance();
			// A new Appearance is built with the old values as fallbacks and then assigned whole,
			// so appearance properties not read here go back to their defaults.
			lAppearance.BackColor = (System.Drawing.Color)lclsLayout.GetLayout("ctlLabel.Appearance.BackColor", base.Appearance.BackColor, _Variables.static_LayoutNamespace);
			lAppearance.BackColor2 = (System.Drawing.Color)lclsLayout.GetLayout("ctlLabel.Appearance.BackColor2", base.Appearance.BackColor2, _Variables.static_LayoutNamespace);
			lAppearance.ForeColor = (System.Drawing.Color)lclsLayout.GetLayout("ctlLabel.Appearance.ForeColor", base.Appearance.ForeColor, _Variables.static_LayoutNamespace);
			lAppearance.BorderColor = (System.Drawing.Color)lclsLayout.GetLayout("ctlLabel.Appearance.BorderColor", base.Appearance.BorderColor, _Variables.static_LayoutNamespace);
			lAppearance.BorderColor2 = (System.Drawing.Color)lclsLayout.GetLayout("ctlLabel.Appearance.BorderColor2", base.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
			lclsLayout.SetFont(ref lAppearance, "ctlLabel.Appearance", _Variables.static_LayoutNamespace);
			base.Appearance = lAppearance;
		}
	}
}

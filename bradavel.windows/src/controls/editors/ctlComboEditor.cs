using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using bradavel.layout.windows;

namespace bradavel.windows.controls.editors
{
	/// <summary>
	/// Combo editor whose colours and font come from the layout namespace. Callers bind it with
	/// DataSource, DisplayMember, ValueMember and DataBind, and read SelectedItem or Text.
	/// </summary>
	public class ctlComboEditor : UltraComboEditor
	{
		public ctlComboEditor()
		{
		}

		/// <summary>
		/// Builds a new Appearance from the layout, so colours a caller set on Appearance (for
		/// example the error colours of the login form) are replaced; without a layout entry the
		/// window colours of the system come back.
		/// </summary>
		public void SetLayout()
		{
			clsLayout lclsLayout = new clsLayout();

			// Set Font from Layout namespace //
			lclsLayout.SetFont(this, "ctlComboEditor", _Variables.static_LayoutNamespace);

			// Appearance //
			Infragistics.Win.Appearance lAppearance = new Infragistics.Win.Appearance();
			lAppearance.BackColor = (Color)lclsLayout.GetLayout("ctlComboEditor.Appearance.BackColor", SystemColors.Window, _Variables.static_LayoutNamespace);
			lAppearance.ForeColor = (Color)lclsLayout.GetLayout("ctlComboEditor.Appearance.ForeColor", SystemColors.WindowText, _Variables.static_LayoutNamespace);
			base.Appearance = lAppearance;
		}
	}
}

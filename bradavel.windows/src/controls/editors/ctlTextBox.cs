using System.Drawing;
using Infragistics.Win.UltraWinEditors;
using bradavel.layout.windows;

namespace bradavel.windows.controls.editors
{
	/// <summary>
	/// Text editor whose colours and font come from the layout namespace. Multiline, PasswordChar
	/// and Scrollbars are the editor's own.
	/// </summary>
	public class ctlTextBox : UltraTextEditor
	{
		public ctlTextBox()
		{
		}

		/// <summary>
		/// Each value falls back to the editor's current value when the layout has no entry.
		/// </summary>
		public void SetLayout()
		{
			clsLayout lclsLayout = new clsLayout();

			// Set Font from Layout namespace //
			lclsLayout.SetFont(this, "ctlTextBox", _Variables.static_LayoutNamespace);

			// Layout settings //
			this.BackColor = (Color)lclsLayout.GetLayout("ctlTextBox.BackColor", this.BackColor, _Variables.static_LayoutNamespace);
			this.ForeColor = (Color)lclsLayout.GetLayout("ctlTextBox.ForeColor", this.ForeColor, _Variables.static_LayoutNamespace);
		}
	}
}

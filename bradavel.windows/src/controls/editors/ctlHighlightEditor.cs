namespace bradavel.windows.controls.editors
{
	/// <summary>
	/// Code editor with syntax highlighting, as the SQL editor form uses it. Language, styles,
	/// selection and undo are the FastColoredTextBox's own.
	/// </summary>
	public class ctlHighlightEditor : bradavel.external.FastColoredTextBox.FastColoredTextBox
	{
		public ctlHighlightEditor()
		{
		}
	}
}

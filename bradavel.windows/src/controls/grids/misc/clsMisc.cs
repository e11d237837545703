/*
 * Turns a template string into a grid cell editor and runs the matching dialog when that cell's
 * edit button is clicked. SetCellTemplate either attaches a new editor component or switches the
 * cell to edit-button style. ClickCellButton checks the same template strings, opens a picker or
 * editor form, and writes back to the cell only when the dialog returns OK. Path and file pickers
 * share one remembered folder, stored in settings under the key _SettingVector + ".path", so a
 * later call with the same vector opens where the last one ended. Matching is by exact,
 * case-sensitive string equality, and a template that matches nothing leaves the cell untouched.
 */
using System.Windows.Forms;
using bradavel.foundation;
using bradavel.foundation.settings;
using bradavel.languages.foundation;
using bradavel.windows.forms.foundation;
using bradavel.windows.@dynamic;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinSchedule;

namespace bradavel.windows.controls.grids.misc
{
	/// <summary>
	/// Holds no fields, so a fresh instance can serve each call and calls do not affect one
	/// another.
	/// </summary>
	public class clsMisc
	{
		/// <summary>
		/// The checks are separate if statements, not else-if, but the template strings are
		/// distinct, so at most one branch runs; for example "{Date}" matches none and changes
		/// nothing.
		/// </summary>
		public void SetCellTemplate(UltraGridCell _UltraGridCell, string _Template)
		{
			// Date //
			if (_Template == "{date}")
			{
				// A new calendar editor is made on each call, so cells never share an editor
				// instance; dates show as a four-digit year, two-digit month and two-digit day.
				UltraCalendarCombo lUltraCalendarCombo = new UltraCalendarCombo();
				lUltraCalendarCombo.Format = "yyyy-MM-dd";
				lUltraCalendarCombo.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
				lUltraCalendarCombo.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				_UltraGridCell.EditorComponent = lUltraCalendarCombo;
			}

			// Time //
			if (_Template == "{time}")
			{
				UltraMaskedEdit lUltraMaskedEdit = new UltraMaskedEdit();
				// The mask takes hours, minutes and seconds; IncludeBoth keeps literals such as
				// the colons and prompt characters in the stored value.
				lUltraMaskedEdit.InputMask = "hh:mm:ss";
				lUltraMaskedEdit.DataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeBoth;
				_UltraGridCell.EditorComponent = lUltraMaskedEdit;
			}

			// Password //
			if (_Template == "{password}")
			{
				UltraTextEditor lUltraTextEditor = new UltraTextEditor();
				// The mask character comes from a shared static, so every password cell shows the
				// same character.
				lUltraTextEditor.PasswordChar = _Variables.static_PasswordChar;
				_UltraGridCell.EditorComponent = lUltraTextEditor;
			}

			// Processing, Path, File, Path/File, SQL, HTML and Text //
			if (_Template == "{processing}" || _Template == "{path}" || _Template == "{file}" || _Template == "{pathfile}" || _Template == "{sql}" || _Template == "{html}" || _Template == "{text}")
			{
				// These templates get no editor of their own; the cell shows an edit button, and
				// the dialog for each one is opened in ClickCellButton.
				_UltraGridCell.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton;
			}
		}

		// ClickCellButton:

		public void ClickCellButton(UltraGridCell _UltraGridCell, string _Template, clsLanguages _clsLanguages, clsSettings _clsSettings, string _SettingVector, Form _Parent, object _Control)
		{
			// Processing //
			if (_Template == "{processing}")
			{
				// The processes form is loaded at run time from a library in the executable folder
				// and opened read-only; its Tag is the value that gets picked.
				forms.foundation.frmBase lfrmProcesses = new clsDynamic().GetBaseForm(bradavel.foundation._Variables.static_ExecutablePath + "bradavel.processing.windows.dll", "bradavel.processing.windows.forms", "frmProcesses", "READONLY", _Parent);
				lfrmProcesses.input_DoCenterForm = true;
				if (lfrmProcesses.ShowDialog() == DialogResult.OK)
				{
					// Tag is copied into the cell as it is, with no type check.
					_UltraGridCell.Value = lfrmProcesses.Tag;
				}
			}

			// Path //
			if (_Template == "{path}")
			{
				FolderBrowserDialog lFolderBrowserDialog = new FolderBrowserDialog();
				// The caption comes from the language resources, with "Select Folder" as the
				// fallback text.
				lFolderBrowserDialog.Description = _clsLanguages.GetText("ctlGridDetails.FolderBrowser.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Select Folder");
				// The setting is read a second time below; an empty value means no folder is
				// remembered, and the dialog keeps its own start folder.
				if (_clsSettings.GetSetting("string", _SettingVector + ".path").ToString() != "")
				{
					// If set, show the current path as selected path //
					lFolderBrowserDialog.SelectedPath = _clsSettings.GetSetting("string", _SettingVector + ".path").ToString();
				}

				// Open dialog and read return text if "OK" is clicked //
				if (lFolderBrowserDialog.ShowDialog() == DialogResult.OK)
				{
					// The folder is saved before the cell is set, so the next path or file pick
					// for this vector starts here.
					_clsSettings.SetSetting("string", _SettingVector + ".path", lFolderBrowserDialog.SelectedPath);
					_UltraGridCell.Value = lFolderBrowserDialog.SelectedPath;
				}
			}

			// File //
			if (_Template == "{file}")
			{
				// {file} and {pathfile} use the same ".path" key, so they share one remembered
				// folder for a given vector.
				OpenFileDialog lOpenFileDialog = new OpenFileDialog();
				lOpenFileDialog.Title = _clsLanguages.GetText("ctlGridDetails.FileDialog.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Select File");
				if (_clsSettings.GetSetting("string", _SettingVector + ".path").ToString() != "")
				{
					// If set, show the current path as selected path //
					lOpenFileDialog.InitialDirectory = _clsSettings.GetSetting("string", _SettingVector + ".path").ToString();
				}

				// Open dialog and read return text if "OK" is clicked //
				if (lOpenFileDialog.ShowDialog() == DialogResult.OK)
				{
					// The setting gets the folder but the cell gets only the file name: picking
					// C:\data\a.txt stores C:\data and writes a.txt.
					_clsSettings.SetSetting("string", _SettingVector + ".path", System.IO.Path.GetDirectoryName(lOpenFileDialog.FileName));
					_UltraGridCell.Value = lOpenFileDialog.SafeFileName;
				}
			}

			// Path/File //
			if (_Template == "{pathfile}")
			{
				OpenFileDialog lOpenFileDialog = new OpenFileDialog();
				lOpenFileDialog.Title = _clsLanguages.GetText("ctlGridDetails.FileDialog.Description", bradavel.foundation._Variables.static_LanguageNamespace, "Select File");
				if (_clsSettings.GetSetting("string", _SettingVector + ".path").ToString() != "")
				{
					// If set, show the current path as selected path //
					lOpenFileDialog.InitialDirectory = _clsSettings.GetSetting("string", _SettingVector + ".path").ToString();
				}

				// Open dialog and read return text if "OK" is clicked //
				if (lOpenFileDialog.ShowDialog() == DialogResult.OK)
				{
					_clsSettings.SetSetting("string", _SettingVector + ".path", System.IO.Path.GetDirectoryName(lOpenFileDialog.FileName));
					// Unlike {file}, the cell keeps the full path; the same pick writes
					// C:\data\a.txt.
					_UltraGridCell.Value = lOpenFileDialog.FileName;
				}
			}

			// SQL //
			if (_Template == "{sql}")
			{
				// Opens a syntax-highlighting editor set to SQL, which is handed the current
				// shared data object.
				forms.frmHighlightEditor lfrmHighlightEditor = new forms.frmHighlightEditor();
				lfrmHighlightEditor.Text = _clsLanguages.GetText("global.Enter", bradavel.foundation._Variables.static_LanguageNamespace, "Enter") + " " + _clsLanguages.GetText("global.Query", bradavel.foundation._Variables.static_LanguageNamespace, "Query");
				lfrmHighlightEditor.input_CodeLanguage = bradavel.external.FastColoredTextBox.Language.SQL;
				lfrmHighlightEditor.input_clsData = bradavel.data._Variables.current_clsData;
				// The cell value is converted to a string; a null value gives an empty text.
				lfrmHighlightEditor.input_Text = System.Convert.ToString(_UltraGridCell.Value);
				lfrmHighlightEditor.input_DoCenterForm = true;
				lfrmHighlightEditor.input_RegistryFormResize = true;
				// An MDI child is replaced by its MdiParent, so the editor is tied to the outer
				// container. When _Parent is null, _Control must be a Control, or the cast below
				// throws.
				if (_Parent != null)
				{
					// Set parent //
					if (_Parent.IsMdiChild)
					{
						lfrmHighlightEditor.input_Parent = _Parent.MdiParent;
					}
					else
					{
						lfrmHighlightEditor.input_Parent = _Parent;
					}
				}
				else
				{
					// Set parent (checks up til 3 levels) //
					if (((Control)_Control).Parent != null)
					{
						// Climbs at most three Parent levels from _Control and uses the first one
						// whose GetFormBaseType result is Form. For a grid in a panel on a form,
						// level one (the panel) fails and level two (the form) is used. If none of
						// the three qualifies, input_Parent is left unset.
						if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.GetType()) == typeof(System.Windows.Forms.Form))
						{
							if (((Form)((Control)_Control).Parent).IsMdiChild)
							{
								lfrmHighlightEditor.input_Parent = ((Form)((Control)_Control).Parent).MdiParent;
							}
							else
							{
								lfrmHighlightEditor.input_Parent = (Form)((Control)_Control).Parent;
							}
						}
						else
						{
							if (((Control)_Control).Parent.Parent != null)
							{
								if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.Parent.GetType()) == typeof(System.Windows.Forms.Form))
								{
									if (((Form)((Control)_Control).Parent.Parent).IsMdiChild)
									{
										lfrmHighlightEditor.input_Parent = ((Form)((Control)_Control).Parent.Parent).MdiParent;
									}
									else
									{
										lfrmHighlightEditor.input_Parent = (Form)((Control)_Control).Parent.Parent;
									}
								}
								else
								{
									if (((Control)_Control).Parent.Parent.Parent != null)
									{
										if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.Parent.Parent.GetType()) == typeof(System.Windows.Forms.Form))
										{
											if (((Form)((Control)_Control).Parent.Parent.Parent).IsMdiChild)
											{
												lfrmHighlightEditor.input_Parent = ((Form)((Control)_Control).Parent.Parent.Parent).MdiParent;
											}
											else
											{
												lfrmHighlightEditor.input_Parent = (Form)((Control)_Control).Parent.Parent.Parent;
											}
										}
									}
								}
							}
						}
					}
				}
				// On Cancel the cell keeps its old value.
				if (lfrmHighlightEditor.ShowDialog() == DialogResult.OK)
				{
					_UltraGridCell.Value = lfrmHighlightEditor.return_Text;
				}
			}

			// HTML //
			if (_Template == "{html}")
			{
				// Follows the same steps as the SQL editor, without a code language or data
				// object.
				forms.frmHTMLEditor lfrmHTMLEditor = new forms.frmHTMLEditor();
				lfrmHTMLEditor.Text = _clsLanguages.GetText("global.Enter", bradavel.foundation._Variables.static_LanguageNamespace, "Enter") + " HTML " + _clsLanguages.GetText("global.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Text");
				// A null cell value gives an empty text here, as with the SQL editor.
				lfrmHTMLEditor.input_Text = System.Convert.ToString(_UltraGridCell.Value);
				lfrmHTMLEditor.input_DoCenterForm = true;
				lfrmHTMLEditor.input_RegistryFormResize = true;
				// Uses the same parent rules as the SQL branch: MDI children give way to their
				// MdiParent, or a Form is searched for up to three levels above _Control.
				if (_Parent != null)
				{
					// Set parent //
					if (_Parent.IsMdiChild)
					{
						lfrmHTMLEditor.input_Parent = _Parent.MdiParent;
					}
					else
					{
						lfrmHTMLEditor.input_Parent = _Parent;
					}
				}
				else
				{
					// Set parent (checks up til 3 levels) //
					if (((Control)_Control).Parent != null)
					{
						if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.GetType()) == typeof(System.Windows.Forms.Form))
						{
							if (((Form)((Control)_Control).Parent).IsMdiChild)
							{
								lfrmHTMLEditor.input_Parent = ((Form)((Control)_Control).Parent).MdiParent;
							}
							else
							{
								lfrmHTMLEditor.input_Parent = (Form)((Control)_Control).Parent;
							}
						}
						else
						{
							if (((Control)_Control).Parent.Parent != null)
							{
								if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.Parent.GetType()) == typeof(System.Windows.Forms.Form))
								{
									if (((Form)((Control)_Control).Parent.Parent).IsMdiChild)
									{
										lfrmHTMLEditor.input_Parent = ((Form)((Control)_Control).Parent.Parent).MdiParent;
									}
									else
									{
										lfrmHTMLEditor.input_Parent = (Form)((Control)_Control).Parent.Parent;
									}
								}
								else
								{
									if (((Control)_Control).Parent.Parent.Parent != null)
									{
										if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.Parent.Parent.GetType()) == typeof(System.Windows.Forms.Form))
										{
											if (((Form)((Control)_Control).Parent.Parent.Parent).IsMdiChild)
											{
												lfrmHTMLEditor.input_Parent = ((Form)((Control)_Control).Parent.Parent.Parent).MdiParent;
											}
											else
											{
												lfrmHTMLEditor.input_Parent = (Form)((Control)_Control).Parent.Parent.Parent;
											}
										}
									}
								}
							}
						}
					}
				}
				if (lfrmHTMLEditor.ShowDialog() == DialogResult.OK)
				{
					_UltraGridCell.Value = lfrmHTMLEditor.return_Text;
				}
			}

			// Text //
			if (_Template == "" || _Template == "{text}")
			{
				// An empty template also comes here, so a cell with no template still opens the
				// plain text editor.
				forms.frmTextEditor lfrmTextEditor = new forms.frmTextEditor();
				lfrmTextEditor.Text = _clsLanguages.GetText("global.Enter", bradavel.foundation._Variables.static_LanguageNamespace, "Enter") + " " + _clsLanguages.GetText("global.Value", bradavel.foundation._Variables.static_LanguageNamespace, "Value");
				// A null cell value gives an empty text here, as with the other editors.
				lfrmTextEditor.input_Text = System.Convert.ToString(_UltraGridCell.Value);
				lfrmTextEditor.input_DoCenterForm = true;
				lfrmTextEditor.input_RegistryFormResize = true;

				// Set parent //
				if (_Parent != null)
				{
					// Parent resolution matches the SQL and HTML branches.
					if (_Parent.IsMdiChild)
					{
						lfrmTextEditor.input_Parent = _Parent.MdiParent;
					}
					else
					{
						lfrmTextEditor.input_Parent = _Parent;
					}
				}
				else
				{
					// Set parent (checks up til 3 levels) //
					if (((Control)_Control).Parent != null)
					{
						if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.GetType()) == typeof(System.Windows.Forms.Form))
						{
							if (((Form)((Control)_Control).Parent).IsMdiChild)
							{
								lfrmTextEditor.input_Parent = ((Form)((Control)_Control).Parent).MdiParent;
							}
							else
							{
								lfrmTextEditor.input_Parent = (Form)((Control)_Control).Parent;
							}
						}
						else
						{
							if (((Control)_Control).Parent.Parent != null)
							{
								if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.Parent.GetType()) == typeof(System.Windows.Forms.Form))
								{
									if (((Form)((Control)_Control).Parent.Parent).IsMdiChild)
									{
										lfrmTextEditor.input_Parent = ((Form)((Control)_Control).Parent.Parent).MdiParent;
									}
									else
									{
										lfrmTextEditor.input_Parent = (Form)((Control)_Control).Parent.Parent;
									}
								}
								else
								{
									if (((Control)_Control).Parent.Parent.Parent != null)
									{
										if (new types.clsTypes().GetFormBaseType(((Control)_Control).Parent.Parent.Parent.GetType()) == typeof(System.Windows.Forms.Form))
										{
											if (((Form)((Control)_Control).Parent.Parent.Parent).IsMdiChild)
											{
												lfrmTextEditor.input_Parent = ((Form)((Control)_Control).Parent.Parent.Parent).MdiParent;
											}
											else
											{
												lfrmTextEditor.input_Parent = (Form)((Control)_Control).Parent.Parent.Parent;
											}
										}
									}
								}
							}
						}
					}
				}
				// The editor's return_Text replaces the cell value only on OK.
				if (lfrmTextEditor.ShowDialog() == DialogResult.OK)
				{
					// Set grid value to new value //
					_UltraGridCell.Value = lfrmTextEditor.return_Text;
				}
			}
		}
	}
}

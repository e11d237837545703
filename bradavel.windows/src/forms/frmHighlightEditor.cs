/*
 * A dialog for editing text in a syntax-highlighting editor, which can also run that text as a
 * query and show the rows in a read-only grid under the editor. The caller fills the input_ fields
 * before showing the form and reads return_Text once it has closed. Load applies the layout, the
 * captions and the language, and Shown then puts input_Text into the editor. Saving, cancelling or
 * closing sets return_Text. The context menu item and F5 both lead to DoExecute, which only runs
 * when input_clsData is set.
 */
using System;
using System.Data;
using System.Windows.Forms;

namespace bradavel.windows.forms
{
    public partial class frmHighlightEditor : bradavel.windows.forms.foundation.frmStandard
    {
        /// <summary>
        /// Data connection handed to the result grid by DoExecute; when it is null, the Execute
        /// menu item is hidden and F5 does nothing.
        /// </summary>
        public bradavel.data.clsData input_clsData;
        public bradavel.external.FastColoredTextBox.Language input_CodeLanguage;
        /// <summary>
        /// Text placed in the editor by the Shown handler, and handed back unchanged when the
        /// dialog is cancelled.
        /// </summary>
        public string input_Text = "";
        /// <summary>
        /// Result read by the caller after closing: the edited text on OK, or input_Text on cancel.
        /// </summary>
        public string return_Text = "";

        bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

        public frmHighlightEditor()
        {
            InitializeComponent();

            // Empties the editor's style buffer, then registers a single marker style with a solid
            // black brush.
            ctlHighlightEditor_Code.ClearStylesBuffer();
            ctlHighlightEditor_Code.AddStyle(new bradavel.external.FastColoredTextBox.MarkerStyle(new System.Drawing.SolidBrush(System.Drawing.Color.Black)));
            // The designer code wires only the editor keys, the menu item and the form events, so
            // the two dialog buttons are hooked up here.
            ctlButton_Left.Click += new System.EventHandler(this.ctlButton_Left_Click);
            ctlButton_Right.Click += new System.EventHandler(this.ctlButton_Right_Click);
        }

        //------------------------------------------------------------------------------------------

        private void frmHighlightEditor_Load(object sender, System.EventArgs e)
        {
            try
            {
                SetLayout();
                private_clsLanguages.LoadLanguageFiles(false);

                // Each caption is looked up by key in the language namespace, with the given
                // English text as the fallback.
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Save", bradavel.foundation._Variables.static_LanguageNamespace, "Save");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");

                FormBorderStyle = FormBorderStyle.SizableToolWindow;
                ctlHighlightEditor_Code.Selection.Start = bradavel.external.FastColoredTextBox.Place.Empty;
                ctlHighlightEditor_Code.DoCaretVisible();
                ctlHighlightEditor_Code.IsChanged = false;
                ctlHighlightEditor_Code.ClearUndo();
                // SetLayout has already run at this point, so this black overrides any fore colour
                // that SetLayout took from the layout settings.
                ctlHighlightEditor_Code.ForeColor = System.Drawing.Color.Black;
                ctlHighlightEditor_Code.Language  = input_CodeLanguage;

                ToolStripMenuItem_Execute.Text = private_clsLanguages.GetText("ToolStripMenuItem_Execute.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Execute");
                ToolStripMenuItem_Execute.Image = new bradavel.resources.clsResources().GetImage("execute", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);

                ctlHighlightEditor_Code.ContextMenuStrip = contextMenuStrip_Editor;

                // Without a data connection there is nothing to run against, so the Execute menu
                // item is hidden.
                if (input_clsData == null)
                {
                    ToolStripMenuItem_Execute.Visible = false;
                }

                // Enter triggers Save and Escape triggers Cancel, and both go through the button
                // handlers below.
                this.AcceptButton = ctlButton_Left;
                this.CancelButton = ctlButton_Right;

                // Gives the editor all but the bottom 100 pixels, so a form 400 pixels tall puts
                // the splitter at 300. DoExecute later moves it to half the height.
                splitContainer_Horizontal.SplitterDistance = this.Height - 100;
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmHighlightEditor_Shown(object sender, System.EventArgs e)
        {
            try
            {
                // The text is assigned only once the form is visible, after Load has finished its
                // setup.
                ctlHighlightEditor_Code.Text = input_Text;
                ctlHighlightEditor_Code.Focus();
                ctlHighlightEditor_Code.Select();
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmHighlightEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // This runs on every close, including the title-bar close box and both buttons,
                // and it stores the current editor text unless the dialog was cancelled, in which
                // case the original text is returned.
                return_Text = (DialogResult == DialogResult.Cancel) ? input_Text : ctlHighlightEditor_Code.Text;
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        //------------------------------------------------------------------------------------------

        private void ctlButton_Left_Click(object sender, System.EventArgs e)
        {
            try
            {
                // The Save button sets DialogResult to OK before calling Close, so FormClosing
                // also takes the editor text and both places store the same value.
                return_Text = ctlHighlightEditor_Code.Text;

                DialogResult = DialogResult.OK;
                this.Close();
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Right_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Cancel returns the original input even if the editor text was changed.
                return_Text = input_Text;

                DialogResult = DialogResult.Cancel;
                this.Close();
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ToolStripMenuItem_Execute_Click(object sender, System.EventArgs e)
        {
            try
            {
                DoExecute();
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlHighlightEditor_Code_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // F5 runs the same path as the context menu's Execute item.
                if (e.KeyCode == Keys.F5)
                {
                    DoExecute();
                }
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlHighlightEditor_Code_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        //------------------------------------------------------------------------------------------

        protected void SetLayout()
        {
            try
            {
                // The base layout is applied first, and the editor's font and colours are set
                // afterwards.
                base.SetLayout();

                private_clsLayout.SetFont(ctlHighlightEditor_Code, "frmHighlightEditor.ctlHighlightEditor_Code", bradavel.windows._Variables.static_LayoutNamespace);

                // The editor takes the colours stored under the ctlButton keys, and its current
                // colours are the fallback when no layout value exists.
                ctlHighlightEditor_Code.BackColor = (System.Drawing.Color)(private_clsLayout.GetLayout("ctlButton.BackColor", ctlHighlightEditor_Code.BackColor, bradavel.windows._Variables.static_LayoutNamespace));
                ctlHighlightEditor_Code.ForeColor = (System.Drawing.Color)(private_clsLayout.GetLayout("ctlButton.ForeColor", ctlHighlightEditor_Code.ForeColor, bradavel.windows._Variables.static_LayoutNamespace));

                // After the base layout step, the grid background is made to match the form's back
                // colour.
                ctlGridOnline_Result.DisplayLayout.Appearance.BackColor = this.BackColor;
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        //------------------------------------------------------------------------------------------

        private void DoExecute()
        {
            try
            {
                // When no data connection is set, the method does nothing at all, including not
                // showing the wait indicator.
                if (input_clsData != null)
                {
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                    this.WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                    // A non-empty selection is run alone. Otherwise the whole editor text is run,
                    // so selecting one statement among several runs only that statement.
                    if (ctlHighlightEditor_Code.SelectedText != "")
                    {
                        ctlGridOnline_Result.input_SQLQuery = ctlHighlightEditor_Code.SelectedText;
                    }
                    else
                    {
                        ctlGridOnline_Result.input_SQLQuery = ctlHighlightEditor_Code.Text;
                    }

                    ctlGridOnline_Result.input_clsData = input_clsData;
                    // The grid is set up as read-only, with no add, delete or update, no primary
                    // key generation and no data merge.
                    ctlGridOnline_Result.input_AllowAddNew = false;
                    ctlGridOnline_Result.input_AllowDelete = false;
                    ctlGridOnline_Result.input_AllowUpdate = false;
                    ctlGridOnline_Result.input_AutoCreatePrimaryKey = false;
                    ctlGridOnline_Result.input_WithDataMerge = false;
                    // Load runs the query, and SetLayout is called afterwards so the grid layout
                    // is applied to the freshly loaded result.
                    ctlGridOnline_Result.Load();
                    ctlGridOnline_Result.SetLayout();

                    // Once results exist, the split is set to half the height, so a 400-pixel form
                    // gives the grid its lower 200 pixels.
                    splitContainer_Horizontal.SplitterDistance = this.Height / 2;

                    this.WaitStop();
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                }
            }
            catch (System.Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
                // The wait indicator and the cursor are reset here as well, so a failed query does
                // not leave the form looking busy.
                this.WaitStop();
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
        }

    }
}

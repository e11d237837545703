/*
 * Edits an HTML fragment in a modal-style dialog. The caller sets input_Text and shows the form,
 * and the Shown handler loads that text into the editor. The Save button, the Cancel button and
 * any other close all pass through FormClosing, which sets return_Text from DialogResult. A Cancel
 * result returns the original input, and any other result returns the editor's current body HTML.
 */
using System;
using System.ComponentModel;
using bradavel.data;
using bradavel.layout.foundation;
using bradavel.layout.windows;
using bradavel.languages.foundation;
using bradavel.windows.messaging;
using bradavel.windows.forms.foundation;
using System.Windows.Forms;
using SpiceLogic.WinHTMLEditor;
using SpiceLogic.WinHTMLEditor.WinForm;

namespace bradavel.windows.forms
{
    public partial class frmHTMLEditor : frmStandard
    {
        /// <summary>
        /// Must be assigned before the form is shown, because the Shown handler copies it into the
        /// editor, and it is also the value returned on cancel.
        /// </summary>
        public string input_Text = "";
        /// <summary>
        /// Result for the caller to read after the form closes.
        /// </summary>
        public string return_Text = "";

        private clsLanguages private_clsLanguages = new clsLanguages();
        private clsLayout private_clsLayout = new clsLayout();

        #region declarations

        private System.ComponentModel.IContainer components = null;

        #endregion

        #region constructor
        /// <summary>
        /// The button handlers are attached only after InitializeComponent has built the form.
        /// </summary>
        public frmHTMLEditor()
        {
            InitializeComponent();
            ctlButton_Left.Click += new System.EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new System.EventHandler(ctlButton_Right_Click);
        }
        #endregion

        /// <summary>
        /// The button captions come from the language files, with "Save" and "Cancel" as fallbacks.
        /// AcceptButton and CancelButton map Enter to Save and Esc to Cancel.
        /// </summary>
        private void frmHTMLEditor_Load(object sender, EventArgs e)
        {
            try
            {
                SetLayout();

                private_clsLanguages.LoadLanguageFiles(false);

                ctlButton_Left.Text = private_clsLanguages.GetText("global.Save", bradavel.foundation._Variables.static_LanguageNamespace, "Save");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
                FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
                this.AcceptButton = ctlButton_Left;
                this.CancelButton = ctlButton_Right;
            }
            catch (Exception a_ex)
            {
                clsMessaging.ShowError(a_ex, this);
            }
        }

        private void frmHTMLEditor_Shown(object sender, EventArgs e)
        {
            try
            {
                this.WinFormHtmlEditor_Editor.BodyHtml = input_Text;
            }
            catch (Exception a_ex)
            {
                clsMessaging.ShowError(a_ex, this);
            }
        }

        /// <summary>
        /// Runs on every close path, including the Close calls in both button handlers, so this
        /// line decides the final return_Text. Cancel keeps input_Text, and any other result takes
        /// the edited body.
        /// </summary>
        private void frmHTMLEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                return_Text = (DialogResult == System.Windows.Forms.DialogResult.Cancel) ? input_Text : WinFormHtmlEditor_Editor.BodyHtml;
            }
            catch (Exception a_ex)
            {
                clsMessaging.ShowError(a_ex, this);
            }
        }

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                return_Text = WinFormHtmlEditor_Editor.BodyHtml;
                DialogResult = System.Windows.Forms.DialogResult.OK;
                Close();
            }
            catch (Exception a_ex)
            {
                clsMessaging.ShowError(a_ex, this);
            }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                return_Text = input_Text;
                DialogResult = System.Windows.Forms.DialogResult.Cancel;
                Close();
            }
            catch (Exception a_ex)
            {
                clsMessaging.ShowError(a_ex, this);
            }
        }

        /// <summary>
        /// Reports layout errors through clsMessaging instead of letting them escape the Load
        /// handler.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                base.SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
    }
}

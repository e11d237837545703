/*
 * Opens a resizable editor for a block of formatted text and returns the edited text to its
 * caller. The caller sets input_Text before ShowDialog. Load applies layout, button captions,
 * scrollbar look and window style, and Shown puts the text into the editor and focuses it. Save
 * copies the editor's text into return_Text with DialogResult OK. Cancel copies input_Text back
 * with DialogResult Cancel, so return_Text holds either the edit or the original.
 */
using System;

using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;

using bradavel.foundation;
using bradavel.windows.messaging;

using bradavel.languages.foundation;
using bradavel.layout.windows;

using bradavel.windows.forms.foundation;



namespace bradavel.windows.forms
{
    public partial class frmTextEditor : frmStandard
    {

        clsLanguages privateLanguages = new clsLanguages();
        clsLayout privateLayout = new clsLayout();

        /// <summary>
        /// This must be set before the form is shown. It is copied into the editor only in the
        /// Shown handler and is read again on Cancel.
        /// </summary>
        public string input_Text = "";
        public string return_Text = "";


        /// <summary>
        /// The Save and Cancel buttons are not declared in this form's designer code, so their
        /// Click handlers are attached here.
        /// </summary>
        public frmTextEditor()
        {

            InitializeComponent();

            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);


        }


        private void frmTextEditor_Load(object sender, EventArgs e)
        {

            try
            {
                // Set screen layout
                SetLayout();

                // Load language files
                privateLanguages.LoadLanguageFiles(false);


                // Set buttons
                ctlButton_Left.Text = privateLanguages.GetText("global.Save", bradavel.foundation._Variables.static_LanguageNamespace, "Save");
                // The window is switched to a sizable tool window after the captions are set. The
                // designer leaves the border style unset, so this is the only place it changes.
                ctlButton_Right.Text = privateLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");


                // Set scrollbar
                UltraFormattedTextEditor_Editor.ScrollBarLook.ViewStyle = Infragistics.Win.UltraWinScrollBar.ScrollBarViewStyle.VisualStudio2005Toolbox;

                // Set border style
                this.FormBorderStyle = FormBorderStyle.SizableToolWindow;

                // Process any shortcut keys
                this.AcceptButton = ctlButton_Left;
                // Enter and Escape are mapped to the Save and Cancel handlers.
                this.CancelButton = ctlButton_Right;

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void frmTextEditor_Shown(object sender, EventArgs e)
        {

            try
            {
                // Until this line the editor holds the designer's placeholder value
                // "ultraFormattedTextEditor1". Setting the text here replaces it only after the
                // form is visible.
                UltraFormattedTextEditor_Editor.Text = input_Text;
                UltraFormattedTextEditor_Editor.Focus();
                UltraFormattedTextEditor_Editor.Select();

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void frmTextEditor_FormClosing(object sender, FormClosingEventArgs e)
        {

            try
            {

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        #region Events


        private void ctlButton_Left_Click(object sender, EventArgs e)
        {

            try
            {
                // The editor's current Text is returned as it stands, including an empty string.
                return_Text = UltraFormattedTextEditor_Editor.Text;

                // Set return value
                DialogResult = DialogResult.OK;

                // Exit
                this.Close();

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        private void ctlButton_Right_Click(object sender, EventArgs e)
        {

            try
            {
                // Any edits are discarded by handing back input_Text unchanged.
                return_Text = input_Text;

                // Set return value
                DialogResult = DialogResult.Cancel;

                // Exit
                this.Close();

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        #endregion



        #region Functions


        /// <summary>
        /// Builds a fresh Appearance and fills each of the five colours from a
        /// "frmTextEditor.UltraFormattedTextEditor_Editor.Appearance..." layout key, with the
        /// editor's current colour passed along. It then sets the font and assigns the whole object
        /// in one step.
        /// </summary>
        protected void SetLayout()
        {

            try
            {
                Infragistics.Win.Appearance AppearanceBase_Temp = new Infragistics.Win.Appearance();

                AppearanceBase_Temp.BackColor = (Color)privateLayout.GetLayout("frmTextEditor.UltraFormattedTextEditor_Editor.Appearance.BackColor", UltraFormattedTextEditor_Editor.Appearance.BackColor, _Variables.static_LayoutNamespace);
                AppearanceBase_Temp.BackColor2 = (Color)privateLayout.GetLayout("frmTextEditor.UltraFormattedTextEditor_Editor.Appearance.BackColor2", UltraFormattedTextEditor_Editor.Appearance.BackColor2, _Variables.static_LayoutNamespace);
                AppearanceBase_Temp.ForeColor = (Color)privateLayout.GetLayout("frmTextEditor.UltraFormattedTextEditor_Editor.Appearance.ForeColor", UltraFormattedTextEditor_Editor.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                AppearanceBase_Temp.BorderColor = (Color)privateLayout.GetLayout("frmTextEditor.UltraFormattedTextEditor_Editor.Appearance.BorderColor", UltraFormattedTextEditor_Editor.Appearance.BorderColor, _Variables.static_LayoutNamespace);
                AppearanceBase_Temp.BorderColor2 = (Color)privateLayout.GetLayout("frmTextEditor.UltraFormattedTextEditor_Editor.Appearance.BorderColor2", UltraFormattedTextEditor_Editor.Appearance.BorderColor2, _Variables.static_LayoutNamespace);

                // SetFont takes the appearance by ref, so the next line assigns whatever object
                // the variable holds after the call.
                privateLayout.SetFont(ref AppearanceBase_Temp, "frmTextEditor.UltraFormattedTextEditor_Editor.Appearance", _Variables.static_LayoutNamespace);

                // A single assignment applies the colours and the font together. An exception in
                // any lookup skips it and leaves the designer's appearance in place.
                UltraFormattedTextEditor_Editor.Appearance = AppearanceBase_Temp;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }


        #endregion


    }

}

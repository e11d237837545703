/*
 * Shows a one-field text prompt and hands the entered text back to its caller. The caller sets the
 * public input_ fields before ShowDialog. The Load handler copies them onto the form, and the two
 * base-form buttons end the dialog with DialogResult OK or Cancel, leaving the result in
 * return_Text. Errors in every handler go to clsMessaging.ShowError rather than back to the
 * caller.
 */
using System;

using System.Windows.Forms;

using bradavel.windows.forms.foundation;

using bradavel.foundation;
using bradavel.languages.foundation;
using bradavel.layout.windows;



namespace bradavel.windows.forms
{
    public partial class frmInput : frmStandard
    {

        clsLanguages privateLanguages = new clsLanguages();
        clsLayout privateLayout = new clsLayout();

        /// <summary>
        /// These are read when the form loads, and input_Text is read again on Cancel, so all of
        /// them must be set before ShowDialog; changes made afterwards do not reach the controls.
        /// </summary>
        public string input_Text = "";
        public string input_Description = "";
        public string input_PasswordChar = "";
        public string return_Text = "";


        /// <summary>
        /// The two buttons are not declared in this form's designer code, so their Click handlers
        /// are attached here after InitializeComponent.
        /// </summary>
        public frmInput()
        {

            InitializeComponent();

            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);

        }


        private void frmInput_Load(object sender, EventArgs e)
        {

            try
            {
                // Set screen layout
                SetLayout();

                // Load language files
                privateLanguages.LoadLanguageFiles(false);


                // Set buttons
                ctlButton_Left.Text = privateLanguages.GetText("global.Save", bradavel.foundation._Variables.static_LanguageNamespace, "Save");
                ctlButton_Right.Text = privateLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");


                // Set title
                this.Text = input_Description;

                // Set input
                ctlTextBox_Input.Text = input_Text;

                // Convert.ToChar needs a string of exactly one character. "*" masks the input, but
                // "**" throws, jumps to the catch and skips the AcceptButton and CancelButton
                // lines below.
                if (input_PasswordChar != "")
                {
                    ctlTextBox_Input.PasswordChar = Convert.ToChar(input_PasswordChar);
                }


                // Enter then runs the Save handler and Escape runs the Cancel handler.
                AcceptButton = ctlButton_Left;
                CancelButton = ctlButton_Right;

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }

        }


        private void frmInput_Shown(object sender, EventArgs e)
        {

            try
            {
                // This runs in Shown because a control can only take focus once the form is
                // visible.
                ctlTextBox_Input.Focus();
                ctlTextBox_Input.Select();

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }

        }


        private void frmInput_FormClosing(object sender, FormClosingEventArgs e)
        {

            try
            {

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }

        }



        #region Events


        /// <summary>
        /// Save passes back whatever is in the box, including an empty string. Setting DialogResult
        /// on a modal form already ends ShowDialog.
        /// </summary>
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {

            try
            {
                // Build return variable
                return_Text = ctlTextBox_Input.Text;


                // Set return value
                DialogResult = DialogResult.OK;

                // Exit
                this.Close();

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }

        }


        /// <summary>
        /// Cancel hands back the original input_Text unchanged, so callers must use DialogResult,
        /// not return_Text, to tell the two outcomes apart.
        /// </summary>
        private void ctlButton_Right_Click(object sender, EventArgs e)
        {

            try
            {
                // Build return variable
                return_Text = input_Text;


                // Set return value
                DialogResult = DialogResult.Cancel;

                // Exit
                this.Close();

            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }

        }


        #endregion



        #region Functions


        /// <summary>
        /// Only the text box's own layout is applied. The Load handler calls this before the
        /// language files are loaded.
        /// </summary>
        protected void SetLayout()
        {

            try
            {
                ctlTextBox_Input.SetLayout();
            }
            catch (Exception e)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(e, this);
            }

        }


        #endregion








    }

}

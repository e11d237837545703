/*
 * Shows errors and prompts for single text values on behalf of the forms. Both static ShowError
 * overloads open frmError modally when _Variables.static_ShowError is true, then write the error
 * to the foundation log. The instance GetInput overloads open frmInput, prefill it from a saved
 * setting, and save the confirmed value back. Each instance has its own settings object and
 * password character, so input_PasswordChar must be set on the same instance before calling
 * GetInput.
 */
using System;
using System.Windows.Forms;

using bradavel.windows.forms;

using bradavel.foundation.settings;

using bradavel.foundation;



namespace bradavel.windows.messaging
{

    public class clsMessaging
    {


        clsSettings privateSettings = new clsSettings();


        /// <summary>
        /// A non-empty value masks the prompt and also stops the confirmed entry from being saved.
        /// It must be exactly one character because frmInput passes it to Convert.ToChar.
        /// </summary>
        public string input_PasswordChar = "";



        /// <summary>
        /// If opening the error form or writing the log throws, a plain MessageBox shows that
        /// exception's message under the application name instead. When the dialog itself throws,
        /// the original error is not logged.
        /// </summary>
        public static void ShowError(string _Message, string _StackTrace, string _Source, Form _Parent)
        {

            try
            {
                if (_Variables.static_ShowError == true)
                {
                    frmError frmErrorObject = new frmError();
                    frmErrorObject.input_Message = _Message;
                    frmErrorObject.input_Details = _StackTrace;
                    frmErrorObject.Text = _Source;
                    frmErrorObject.input_Parent = _Parent;
                    frmErrorObject.TopMost = true;
                    frmErrorObject.input_RegistryFormResize = false;
                    frmErrorObject.input_DoCenterForm = true;

                    // ShowDialog blocks until the user closes the form, so the log line is written
                    // after that. When the dialog is switched off, the log is written straight
                    // away.
                    frmErrorObject.ShowDialog();
                }

                bradavel.foundation.messaging.clsMessaging.WriteErrorLog(_Message, _StackTrace, _Source);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, bradavel.foundation._Variables.static_Name);
            }

        }


        /// <summary>
        /// This follows the same flow, taking the message and stack trace from the exception. The
        /// TargetSite text serves as both the window title and the log source.
        /// </summary>
        public static void ShowError(Exception _Exception, Form _Parent)
        {

            try
            {
                if (_Variables.static_ShowError == true)
                {
                    frmError frmErrorObject = new frmError();
                    frmErrorObject.input_Message = _Exception.Message;
                    frmErrorObject.input_Details = _Exception.StackTrace;
                    frmErrorObject.Text = _Exception.TargetSite.ToString();
                    frmErrorObject.input_Parent = _Parent;
                    frmErrorObject.TopMost = true;
                    frmErrorObject.input_RegistryFormResize = false;
                    frmErrorObject.input_DoCenterForm = true;

                    frmErrorObject.ShowDialog();
                }

                bradavel.foundation.messaging.clsMessaging.WriteErrorLog(_Exception.Message, _Exception.StackTrace, _Exception.TargetSite.ToString());
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message, bradavel.foundation._Variables.static_Name);
            }

        }


        /// <summary>
        /// Remembers the last confirmed unmasked entry per description, e.g. description "Server" is stored
        /// under "GetInput.Server.DefaultInput". The stored value is offered only when the caller
        /// passes an empty default. Cancel returns "" and keeps the stored value, so callers get ""
        /// both on Cancel and on a confirmed empty entry.
        /// </summary>
        public string GetInput(string _DescriptionText, string _DefaultInput)
        {

            // First assign any registry settings
            if (_DefaultInput == "")
            {
                // The saved value is consulted only when the default is empty. The setting is read
                // twice, once for the test and once for the value.
                if (privateSettings.GetSetting("string", "GetInput." + _DescriptionText + ".DefaultInput").ToString() != "")
                {
                    _DefaultInput = privateSettings.GetSetting("string", "GetInput." + _DescriptionText + ".DefaultInput").ToString();
                }
            }


            forms.frmInput frmInputObject = new forms.frmInput();
            frmInputObject.input_Description = _DescriptionText;
            frmInputObject.input_Text = _DefaultInput;
            frmInputObject.input_PasswordChar = input_PasswordChar;

            // The modal prompt opens with no parent and no centering request, unlike the
            // four-argument overload.
            frmInputObject.ShowDialog();


            // Handle return value
            if (frmInputObject.DialogResult == DialogResult.OK)
            {
                // Store registry setting
                if (input_PasswordChar == "")
                    privateSettings.SetSetting("string", "GetInput." + _DescriptionText + ".DefaultInput", frmInputObject.return_Text);

                // Return
                return frmInputObject.return_Text;
            }
            else
            {
                return "";
            }

        }


        /// <summary>
        /// Follows the same prefill, saving and return rules as the two-argument overload, and also
        /// passes a parent form and a centering flag to frmInput.
        /// </summary>
        public string GetInput(string _DescriptionText, string _DefaultInput, object _CallingForm, bool _DoCenterForm)
        {

            // First assign any registry settings
            if (_DefaultInput == "")
            {
                if (privateSettings.GetSetting("string", "GetInput." + _DescriptionText + ".DefaultInput").ToString() != "")
                {
                    _DefaultInput = privateSettings.GetSetting("string", "GetInput." + _DescriptionText + ".DefaultInput").ToString();
                }
            }


            forms.frmInput frmInputObject = new forms.frmInput();
            frmInputObject.input_Description = _DescriptionText;
            frmInputObject.input_Text = _DefaultInput;
            frmInputObject.input_PasswordChar = input_PasswordChar;
            frmInputObject.input_DoCenterForm = _DoCenterForm;
            // Casting to Form throws InvalidCastException for any non-null object that is not a
            // Form. That happens before the dialog opens and outside any catch, while null passes
            // through as no parent.
            frmInputObject.input_Parent = (Form)_CallingForm;

            frmInputObject.ShowDialog();


            // Handle return value
            if (frmInputObject.DialogResult == DialogResult.OK)
            {
                // Store registry setting
                if (input_PasswordChar == "")
                    privateSettings.SetSetting("string", "GetInput." + _DescriptionText + ".DefaultInput", frmInputObject.return_Text);

                // Return
                return frmInputObject.return_Text;
            }
            else
            {
                // Any result other than OK, including closing the window, returns "".
                return "";
            }

        }



    }

}

/*
 * Sends SMS and fax messages through the eCall web service, with one asynchronous call per
 * recipient, and reports the outcome in public string fields. Each send method clears its own
 * status and error fields, attaches a completion handler to a new client and then starts the
 * calls. The handler later writes either the error message or the service's response text. The
 * fields are therefore still empty when the method returns, and they hold the latest completed
 * call's result once callbacks arrive.
 */
using bradavel.references.ecall;
using bradavel.foundation;
using bradavel.foundation.security;

namespace bradavel.misc.ecall
{
    public class clseCall
    {
        /// <summary>
        /// Both values are kept encrypted, and every call decrypts them with
        /// clsSecurity.DecryptString using _Variables.static_GlobalPassword.
        /// </summary>
        private string private_Username = "gIZe2yiSuylpUR8cQUKd0ZwVDYHPaqoAGurxJEgg/Pk=";
        private string private_Password = "smvbj1Lte+pTuc028HBB0tKdZy7TPq7q7PbeDi90mVy=";

        public string return_SendStatusSMS = "";
        public string return_SendErrorSMS = "";

        public string return_SendStatusFAX = "";
        public string return_SendErrorFAX = "";

        public void SendSMS(string _Sender, string[] _Recipients, string _Message, string _SendDate = "")
        {
            eCall _eCall = new references.ecall.eCall();
            // The handler is attached before the calls start, and this one client and handler
            // serve every recipient of this send.
            _eCall.SendSMSBasicCompleted += 
                new SendSMSBasicCompletedEventHandler(_eCall_SendSMSBasicCompleted);

            return_SendStatusSMS = "";
            return_SendErrorSMS = "";

            foreach (string Recipient in _Recipients)
            {
                _eCall.SendSMSBasicAsync(
                    new clsSecurity().DecryptString(private_Username, _Variables.static_GlobalPassword), 
                    new clsSecurity().DecryptString(private_Password, _Variables.static_GlobalPassword), 
                    Recipient, _Message, "", _Sender, "", "", _SendDate, "", "", "");
            }   
        }

        void _eCall_SendSMSBasicCompleted(object sender, SendSMSBasicCompletedEventArgs e)
        {
            // A failure writes only the error field and a success writes only the status field, so
            // after mixed outcomes both can be set at once.
            if (e.Error != null)
            {
                return_SendErrorSMS = e.Error.Message;
            }
            else
            {
                return_SendStatusSMS = e.Result.ResponseText;
            }
        }

        public void SendFAX(string _Sender, string[] _Recipients, string _Subject, string _Message, string _SendDate = "")
        {
            eCall _eCall = new references.ecall.eCall();
            _eCall.SendFaxBasicCompleted += 
                new SendFaxBasicCompletedEventHandler(_eCall_SendFaxBasicCompleted);

            return_SendStatusFAX = "";
            return_SendErrorFAX = "";

            foreach (string Recipient in _Recipients)
            {
                _eCall.SendFaxBasicAsync(
                    new clsSecurity().DecryptString(private_Username, _Variables.static_GlobalPassword),
                    new clsSecurity().DecryptString(private_Password, _Variables.static_GlobalPassword),
                    Recipient, _Message, "", _Sender, _Subject, _SendDate);
            }      
        }

        void _eCall_SendFaxBasicCompleted(object sender, SendFaxBasicCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                return_SendErrorFAX = e.Error.Message;
            }
            else
            {
                return_SendStatusFAX = e.Result.ResponseText;
            }
        }
    }
}

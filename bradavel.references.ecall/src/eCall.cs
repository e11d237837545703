using System;
using System.ComponentModel;
using System.Configuration;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace bradavel.references.ecall
{
    /// <summary>
    /// Client of the eCall web service (SMS and FAX). The address is the appSettings key
    /// "bradavel.references.ecall.eCall" of the program's .config file, else the service itself;
    /// static_URL may also be set before the first call.
    /// </summary>
    [WebServiceBinding(Name = "eCallSoap", Namespace = "http://www.ecall.ch/")]
    public class eCall : SoapHttpClientProtocol
    {
        public static string static_URL = ConfigurationManager.AppSettings["bradavel.references.ecall.eCall"] ?? "https://soap.ecall.ch/eCall.asmx";

        private SendOrPostCallback SendSMSBasicOperationCompleted;
        private SendOrPostCallback SendFaxBasicOperationCompleted;

        public event SendSMSBasicCompletedEventHandler SendSMSBasicCompleted;
        public event SendFaxBasicCompletedEventHandler SendFaxBasicCompleted;

        public eCall()
        {
            this.Url = static_URL;
        }

        /// <summary>
        /// SendSMSBasic and SendFaxBasic are not called directly, yet they are needed: InvokeAsync finds
        /// the SOAP message of an ...Async call by its method name in these signatures and attributes.
        /// </summary>
        [SoapDocumentMethod("http://www.ecall.ch/SendSMSBasic", RequestNamespace = "http://www.ecall.ch/", ResponseNamespace = "http://www.ecall.ch/")]
        public Response SendSMSBasic(string AccountName, string AccountPassword, string Address, string Message, string JobID, string Callback,
            string Notification, string Answer, string SendDate, string MsgType, string NoLog, string AlwaysNotification)
        {
            object[] results = this.Invoke("SendSMSBasic", new object[] { AccountName, AccountPassword, Address, Message, JobID, Callback,
                Notification, Answer, SendDate, MsgType, NoLog, AlwaysNotification });
            return (Response)results[0];
        }

        /// <summary>
        /// Returns at once; SendSMSBasicCompleted is raised when the answer (or the error) arrives.
        /// Each call gets its own state object, so several calls (one per recipient) can be
        /// outstanding at the same time.
        /// </summary>
        public void SendSMSBasicAsync(string AccountName, string AccountPassword, string Address, string Message, string JobID, string Callback,
            string Notification, string Answer, string SendDate, string MsgType, string NoLog, string AlwaysNotification)
        {
            if (this.SendSMSBasicOperationCompleted == null)
            {
                this.SendSMSBasicOperationCompleted = new SendOrPostCallback(this.OnSendSMSBasicOperationCompleted);
            }
            this.InvokeAsync("SendSMSBasic", new object[] { AccountName, AccountPassword, Address, Message, JobID, Callback,
                Notification, Answer, SendDate, MsgType, NoLog, AlwaysNotification }, this.SendSMSBasicOperationCompleted, new object());
        }

        private void OnSendSMSBasicOperationCompleted(object arg)
        {
            if (this.SendSMSBasicCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.SendSMSBasicCompleted(this, new SendSMSBasicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        [SoapDocumentMethod("http://www.ecall.ch/SendFaxBasic", RequestNamespace = "http://www.ecall.ch/", ResponseNamespace = "http://www.ecall.ch/")]
        public Response SendFaxBasic(string AccountName, string AccountPassword, string Address, string Message, string JobID,
            string FaxHeaderID, string FaxHeaderInfo, string SendDate)
        {
            object[] results = this.Invoke("SendFaxBasic", new object[] { AccountName, AccountPassword, Address, Message, JobID,
                FaxHeaderID, FaxHeaderInfo, SendDate });
            return (Response)results[0];
        }

        /// <summary>
        /// Returns at once; SendFaxBasicCompleted is raised when the answer (or the error) arrives.
        /// Each call gets its own state object, as in SendSMSBasicAsync.
        /// </summary>
        public void SendFaxBasicAsync(string AccountName, string AccountPassword, string Address, string Message, string JobID,
            string FaxHeaderID, string FaxHeaderInfo, string SendDate)
        {
            if (this.SendFaxBasicOperationCompleted == null)
            {
                this.SendFaxBasicOperationCompleted = new SendOrPostCallback(this.OnSendFaxBasicOperationCompleted);
            }
            this.InvokeAsync("SendFaxBasic", new object[] { AccountName, AccountPassword, Address, Message, JobID,
                FaxHeaderID, FaxHeaderInfo, SendDate }, this.SendFaxBasicOperationCompleted, new object());
        }

        private void OnSendFaxBasicOperationCompleted(object arg)
        {
            if (this.SendFaxBasicCompleted != null)
            {
                InvokeCompletedEventArgs invokeArgs = (InvokeCompletedEventArgs)arg;
                this.SendFaxBasicCompleted(this, new SendFaxBasicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }

    /// <summary>
    /// Answer of the service to a send order.
    /// </summary>
    [XmlType(Namespace = "http://www.ecall.ch/")]
    public class Response
    {
        public string ResponseText;
    }

    public delegate void SendSMSBasicCompletedEventHandler(object sender, SendSMSBasicCompletedEventArgs e);

    public class SendSMSBasicCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal SendSMSBasicCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState)
            : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <summary>
        /// Throws when the call failed (see Error).
        /// </summary>
        public Response Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (Response)this.results[0];
            }
        }
    }

    public delegate void SendFaxBasicCompletedEventHandler(object sender, SendFaxBasicCompletedEventArgs e);

    public class SendFaxBasicCompletedEventArgs : AsyncCompletedEventArgs
    {
        private object[] results;

        internal SendFaxBasicCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState)
            : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        /// <summary>
        /// Throws when the call failed (see Error).
        /// </summary>
        public Response Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (Response)this.results[0];
            }
        }
    }
}

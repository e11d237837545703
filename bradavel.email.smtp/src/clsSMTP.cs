/*
 * Builds and sends one email over SMTP, with up to five file attachments and an optional
 * spreadsheet made from a SQL query's results. The short SendMail overload forwards to the long
 * one with port 0 and empty credentials. The long overload checks the To list and fills a
 * MailMessage. It then runs the query and converts the results through clsExcel, optionally zips
 * each file through clsZIP and checks zipped sizes against a limit, then sends. It returns a
 * status string for a missing To address or an oversized attachment; any other failure surfaces as
 * an exception, since nothing here catches one.
 */
using System;
using System.Net.Mail; 
using System.Data.SqlClient;
using System.Data;
using bradavel.foundation.office.excel;
using System.IO;
using System.Net;
using bradavel.foundation.zip;
    
namespace bradavel.email.smtp
{
    public class clsSMTP
    {
        /// <summary>
        /// Passes port 0 and empty username and password, so the long overload keeps the client's
        /// default port and sets no credentials.
        /// </summary>
        public string SendMail(string _From, string _To, string _Cc, string _Bcc, string _Subject, string _Body, string _SQLStatement,
            string _MailDataPath, string _Attachment1Path, string _Attachment2Path, string _Attachment3Path, string _Attachment4Path, string _Attachment5Path,
            bool _IsBodyHTML, bool _IsPriorityHigh, string _SMTPServer, bool _DoZip, int _MaxAttachmentSize)
        {
            return this.SendMail(_From, _To, _Cc, _Bcc, _Subject, _Body, _SQLStatement,
                _MailDataPath, _Attachment1Path, _Attachment2Path, _Attachment3Path, _Attachment4Path, _Attachment5Path,
                _IsBodyHTML, _IsPriorityHigh, _SMTPServer,0,"","",_DoZip,_MaxAttachmentSize);
        }
        /// <summary>
        /// Returns "SUCCESS", "ERROR: No To eMail Address" before any mail is built, or "ERROR: "
        /// plus a size message after the mail has already been sent without the oversized file.
        /// </summary>
        public string SendMail(string _From, string _To, string _Cc, string _Bcc, string _Subject, string _Body, string _SQLStatement,
            string _MailDataPath, string _Attachment1Path, string _Attachment2Path, string _Attachment3Path, string _Attachment4Path, string _Attachment5Path,
            bool _IsBodyHTML, bool _IsPriorityHigh, string _SMTPServer,int _SMTPPort,string _SMTPUsername,string _SMTPPassword, bool _DoZip, int _MaxAttachmentSize)
        {
            // Each oversized attachment overwrites this, so only the last one found is reported
            // even if several were dropped.
            string OverSizeMessage = "";
            bradavel.foundation.zip.clsZIP objZIP = new clsZIP();
            // Zero is the "not given" value; the limit is in bytes and is compared only against
            // zipped files.
            if (_MaxAttachmentSize == 0)
            {
                _MaxAttachmentSize = 5000000; //Default 5 MB.
            }
            // Semicolon is the only separator for the To, Cc and Bcc lists.
            string TempString1 = ";";
            char[] separator1 = TempString1.ToCharArray();
            // The parts are not zero-padded, so the length of the name varies: for example hour 9
            // and minute 5 contribute "95". The name is used for the DataSet table, the XML file
            // and the Excel base path.
            string ExportFileName = DateTime.Now.Year.ToString() + DateTime.Now.Month.ToString() + DateTime.Now.Day.ToString() + 
                DateTime.Now.Hour.ToString() + DateTime.Now.Minute.ToString() + DateTime.Now.Second.ToString() + DateTime.Now.Millisecond.ToString();

            // Appends a trailing backslash so that plain concatenation below forms a file path; an
            // empty path is left empty, so the export files are written relative to the working
            // directory.
            if (_MailDataPath != "")
            {
                if (_MailDataPath.Substring(_MailDataPath.Length - 1, 1) != @"\")
                {
                    _MailDataPath = _MailDataPath + @"\";
                }
            }

            MailMessage msg = new MailMessage();
            msg.From = new MailAddress(_From);
            // At least one To entry is required; Cc and Bcc are optional.
            if (_To != "")
            {
                string[] ToList = _To.Split(separator1, StringSplitOptions.RemoveEmptyEntries);
                foreach (string arrayTo in ToList)
                {
                    msg.To.Add(arrayTo);
                }
            }
            else
            {
                return "ERROR: No To eMail Address";
            }
            if (_Cc != "")
            {
                string[] CcList = _Cc.Split(separator1, StringSplitOptions.RemoveEmptyEntries);
                foreach (string arrayCc in CcList)
                {
                    msg.CC.Add(arrayCc);
                }
            }
            if (_Bcc != "")
            {
                string[] BccList = _Bcc.Split(separator1, StringSplitOptions.RemoveEmptyEntries);
                foreach (string arrayBcc in BccList)
                {
                    msg.Bcc.Add(arrayBcc);
                }
            }
            msg.Subject = _Subject;
            msg.Body = _Body;
            msg.IsBodyHtml = _IsBodyHTML;
            // Only two priorities are used; low is never set.
            if (_IsPriorityHigh == true)
            {
                msg.Priority = MailPriority.High;
            }
            else
            {
                msg.Priority = MailPriority.Normal;
            }

            // The query step runs only for a non-empty statement and needs _MailDataPath to point
            // to a writable folder, since both the XML and the Excel file are written there.
            if (_SQLStatement != "")
            {
                // The connection string comes from a static setting, so every call uses the same
                // database.
                using (SqlConnection myConnection = new SqlConnection(bradavel.sql._Variables.static_SQLServerConnectionString))
                {
                    myConnection.Open();

                    SqlCommand myCommand = new SqlCommand();
                    myCommand.CommandText = _SQLStatement;
                    myCommand.CommandTimeout = 0;
                    myCommand.Connection = myConnection;
                    // Fill opens no second connection here because myConnection is already open;
                    // the result table is named after ExportFileName.
                    SqlDataAdapter adapter = new SqlDataAdapter(_SQLStatement, myConnection);
                    DataSet dataSet = new DataSet();
                    adapter.Fill(dataSet, ExportFileName);
                    // The XML copy stays on disk beside the generated report and is not attached.
                    dataSet.WriteXml(_MailDataPath + ExportFileName + ".xml");

                    //convert to Excel and Attach it to Mail. 
                    clsExcel objExcel = new clsExcel();
                    // Receives the base path without an extension and returns the path of the file
                    // it created; the report is attached only if that path exists.
                    string strReportLocation = objExcel.GenerateExcelFromXML(_MailDataPath + ExportFileName, 
                        dataSet, ExportFileName);
                    if (System.IO.File.Exists(strReportLocation))
                    {
                        // The 4 passed to CreateZip is forwarded as given. The returned zip path
                        // replaces the report path, and only the zipped file is size-checked.
                        if (_DoZip == true)
                        {
                            strReportLocation = objZIP.CreateZip(strReportLocation, 4);
                            if (System.IO.File.Exists(strReportLocation))
                            {
                                FileInfo FileZipL = new FileInfo(strReportLocation);
                                // The test is >=, so with the default limit a 5,000,000-byte zip
                                // is dropped and a 4,999,999-byte zip is attached.
                                if (FileZipL.Length >= _MaxAttachmentSize)
                                {
                                    OverSizeMessage = "Size of attachment " + FileZipL.Name + " is too big: " + FileZipL.Length.ToString() + " bytes.";
                                }
                                else
                                {
                                    Attachment AttachmentFromQuery = new Attachment(strReportLocation);
                                    msg.Attachments.Add(AttachmentFromQuery);
                                }
                            }
                        }
                        else
                        {
                            Attachment  AttachmentFromQuery = new Attachment(strReportLocation);
                            msg.Attachments.Add(AttachmentFromQuery);
                        }
                    }
                    myConnection.Close();
                }
            }

            // Attachments 1 to 5 follow the same pattern: an empty or non-existent path is skipped
            // silently, and zipping replaces the parameter with the zip's path.
            if (_Attachment1Path != "")
            {
                if (System.IO.File.Exists(_Attachment1Path))
                {
                    if (_DoZip == true)
                    {
                        _Attachment1Path = objZIP.CreateZip(_Attachment1Path, 4);
                        // If CreateZip yields no existing file, the attachment is dropped with no
                        // message.
                        if (System.IO.File.Exists(_Attachment1Path))
                        {
                            FileInfo FileZipL = new FileInfo(_Attachment1Path);
                            if (FileZipL.Length >= _MaxAttachmentSize)
                            {
                                OverSizeMessage = "Size of attachment " + FileZipL.Name + " is too big: " + FileZipL.Length.ToString() + " bytes.";
                            }
                            else
                            {
                                Attachment Attachment1 = new Attachment(_Attachment1Path);
                                msg.Attachments.Add(Attachment1);
                            }
                        }
                    }
                    else
                    {
                        Attachment Attachment1 = new Attachment(_Attachment1Path);
                        msg.Attachments.Add(Attachment1);
                    }
                }
            }
            // Same handling as attachment 1.
            if (_Attachment2Path != "")
            {
                if (System.IO.File.Exists(_Attachment2Path))
                {
                    if (_DoZip == true)
                    {
                        _Attachment2Path = objZIP.CreateZip(_Attachment2Path, 4);
                        if (System.IO.File.Exists(_Attachment2Path))
                        {
                            FileInfo FileZipL = new FileInfo(_Attachment2Path);
                            if (FileZipL.Length >= _MaxAttachmentSize)
                            {
                                OverSizeMessage = "Size of attachment " + FileZipL.Name + " is too big: " + FileZipL.Length.ToString() + " bytes.";
                            }
                            else
                            {
                                Attachment Attachment2 = new Attachment(_Attachment2Path);
                                msg.Attachments.Add(Attachment2);
                            }
                        }
                    }
                    else
                    {
                        Attachment Attachment2 = new Attachment(_Attachment2Path);
                        msg.Attachments.Add(Attachment2);
                    }
                }
            }
            // Same handling as attachment 1.
            if (_Attachment3Path != "")
            {
                if (System.IO.File.Exists(_Attachment3Path))
                {
                    if (_DoZip == true)
                    {
                        _Attachment3Path = objZIP.CreateZip(_Attachment3Path, 4);
                        if (System.IO.File.Exists(_Attachment3Path))
                        {
                            FileInfo FileZipL = new FileInfo(_Attachment3Path);
                            if (FileZipL.Length >= _MaxAttachmentSize)
                            {
                                OverSizeMessage = "Size of attachment " + FileZipL.Name + " is too big: " + FileZipL.Length.ToString() + " bytes.";
                            }
                            else
                            {
                                Attachment Attachment3 = new Attachment(_Attachment3Path);
                                msg.Attachments.Add(Attachment3);
                            }
                        }
                    }
                    else
                    {
                        Attachment Attachment3 = new Attachment(_Attachment3Path);
                        msg.Attachments.Add(Attachment3);
                    }
                }
            }
            // Same handling as attachment 1.
            if (_Attachment4Path != "")
            {
                if (System.IO.File.Exists(_Attachment4Path))
                {
                    if (_DoZip == true)
                    {
                        _Attachment4Path = objZIP.CreateZip(_Attachment4Path, 4);
                        if (System.IO.File.Exists(_Attachment4Path))
                        {
                            FileInfo FileZipL = new FileInfo(_Attachment4Path);
                            if (FileZipL.Length >= _MaxAttachmentSize)
                            {
                                OverSizeMessage = "Size of attachment " + FileZipL.Name + " is too big: " + FileZipL.Length.ToString() + " bytes.";
                            }
                            else
                            {
                                Attachment Attachment4 = new Attachment(_Attachment4Path);
                                msg.Attachments.Add(Attachment4);
                            }
                        }
                    }
                    else
                    {
                        Attachment Attachment4 = new Attachment(_Attachment4Path);
                        msg.Attachments.Add(Attachment4);
                    }
                }
            }
            // Same handling as attachment 1.
            if (_Attachment5Path != "")
            {
                if (System.IO.File.Exists(_Attachment5Path))
                {
                    if (_DoZip == true)
                    {
                        _Attachment5Path = objZIP.CreateZip(_Attachment5Path, 4);
                        if (System.IO.File.Exists(_Attachment5Path))
                        {
                            FileInfo FileZipL = new FileInfo(_Attachment5Path);
                            if (FileZipL.Length >= _MaxAttachmentSize)
                            {
                                OverSizeMessage = "Size of attachment " + FileZipL.Name + " is too big: " + FileZipL.Length.ToString() + " bytes.";
                            }
                            else
                            {
                                Attachment Attachment5 = new Attachment(_Attachment5Path);
                                msg.Attachments.Add(Attachment5);
                            }
                        }
                    }
                    else
                    {
                        Attachment Attachment5 = new Attachment(_Attachment5Path);
                        msg.Attachments.Add(Attachment5);
                    }
                }
            }
                SmtpPermission p = new SmtpPermission(SmtpAccess.Connect); 
                // The host is set both through the constructor and through the property; both use
                // the same value.
                SmtpClient smtp = new SmtpClient(_SMTPServer);
                smtp.Host = _SMTPServer;
                // Port 0 means "not given" and keeps the client's default port.
                if (_SMTPPort != 0)
                {
                    smtp.Port = _SMTPPort;
                }
                smtp.DeliveryMethod = SmtpDeliveryMethod.Network;
                // Credentials are set only when a username is given; the password is used as
                // passed, even if empty.
                if (_SMTPUsername != "")
                {
                    smtp.Credentials = new NetworkCredential(_SMTPUsername, _SMTPPassword);
                }
                // Send is synchronous and blocks until the server accepts the mail or throws; any
                // exception here skips the status return.
                smtp.Send(msg);
                // The mail has been sent by this point, so an ERROR result here means it went out
                // without the oversized file, not that sending failed.
                if (OverSizeMessage == "")
                {
                    return "SUCCESS";
                }
                else
                {
                    return "ERROR: " + OverSizeMessage;
                }
        }
    }
}

using System;
using System.IO;
using System.Net;

namespace bradavel.network.ftp
{
    public class clsFTP
    {
        public clsFTP()
        {
        }

        /// <summary>
        /// Stores the whole content of _File (from its start, whatever its position) as the file
        /// _URL (ftp://host/path/name) on the FTP server, replacing an older file of that name.
        /// Throws a WebException when the server refuses the login or the file.
        /// </summary>
        public void UploadFile(string _URL, string _Username, string _Password, MemoryStream _File)
        {
            FtpWebRequest v_FtpWebRequest = (FtpWebRequest)WebRequest.Create(_URL);
            v_FtpWebRequest.Method = WebRequestMethods.Ftp.UploadFile;
            v_FtpWebRequest.Credentials = new NetworkCredential(_Username, _Password);
            v_FtpWebRequest.UseBinary = true;

            byte[] v_Content = _File.ToArray();
            v_FtpWebRequest.ContentLength = v_Content.Length;

            using (Stream v_Stream = v_FtpWebRequest.GetRequestStream())
            {
                v_Stream.Write(v_Content, 0, v_Content.Length);
            }

            using (FtpWebResponse v_FtpWebResponse = (FtpWebResponse)v_FtpWebRequest.GetResponse())
            {
            }
        }
    }
}

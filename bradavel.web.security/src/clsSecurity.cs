/*
 * Converts text to Base64 of its UTF-8 bytes and back, so DecryptData reverses EncryptData.
 */
using System;
using System.Web;

namespace bradavel.web.security
{
    public class clsSecurity
    {
        public string EncryptData(string _Data2Encrypt) {
            // For example, "hi" becomes bytes 0x68 0x69, returned as "aGk=".
            byte[] data = System.Text.Encoding.UTF8.GetBytes(_Data2Encrypt);
            string returnValue = System.Convert.ToBase64String(data);
            return returnValue;
        }
        public string DecryptData(string _Data2Decrypt) {
            // Input that is not valid Base64 throws FormatException here.
            byte[] data = System.Convert.FromBase64String(_Data2Decrypt);
            string returnValue = System.Text.Encoding.UTF8.GetString(data);
            return returnValue;
        }
    }
}

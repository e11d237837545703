using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace bradavel.foundation.security
{
    /// <summary>
    /// Encrypts texts with a password: AES-256 (CBC, PKCS7), key, IV and check key derived from
    /// the password with PBKDF2 (Rfc2898DeriveBytes, SHA-1, 1000 rounds, fixed salt), followed
    /// by the first 16 bytes of an HMAC-SHA256 of the cipher text, all as Base64.
    /// The same text and password always give the same result, because stored passwords are
    /// compared in their encrypted form (users.data.clsUser.CheckLogin).
    /// </summary>
    public class clsSecurity
    {
        private static readonly byte[] private_Salt = Encoding.ASCII.GetBytes("bradavel.foundation.security");

        private const int private_MacLength = 16;

        public clsSecurity()
        {
        }

        public string EncryptString(string _Text, string _Password)
        {
            byte[] _Key, _IV, _MacKey;
            DeriveKeys(_Password, out _Key, out _IV, out _MacKey);

            byte[] _Cipher;
            using (Aes _Aes = Aes.Create())
            using (ICryptoTransform _Encryptor = _Aes.CreateEncryptor(_Key, _IV))
            {
                byte[] _Plain = Encoding.UTF8.GetBytes(_Text);
                _Cipher = _Encryptor.TransformFinalBlock(_Plain, 0, _Plain.Length);
            }

            byte[] _Result = new byte[_Cipher.Length + private_MacLength];
            Buffer.BlockCopy(_Cipher, 0, _Result, 0, _Cipher.Length);
            Buffer.BlockCopy(GetMac(_MacKey, _Cipher), 0, _Result, _Cipher.Length, private_MacLength);

            return Convert.ToBase64String(_Result);
        }

        /// <summary>
        /// The text EncryptString gave _EncryptedText for. Throws a CryptographicException when
        /// _EncryptedText was not encrypted with _Password (and a FormatException when it is no
        /// Base64 at all).
        /// </summary>
        public string DecryptString(string _EncryptedText, string _Password)
        {
            byte[] _Key, _IV, _MacKey;
            DeriveKeys(_Password, out _Key, out _IV, out _MacKey);

            byte[] _Data = Convert.FromBase64String(_EncryptedText);
            if (_Data.Length < private_MacLength + 16)
            {
                throw new CryptographicException("The text is not encrypted with this password.");
            }

            byte[] _Cipher = new byte[_Data.Length - private_MacLength];
            Buffer.BlockCopy(_Data, 0, _Cipher, 0, _Cipher.Length);

            byte[] _Mac = GetMac(_MacKey, _Cipher);
            int _Difference = 0;
            for (int i = 0; i < private_MacLength; i++)
            {
                _Difference |= _Mac[i] ^ _Data[_Cipher.Length + i];
            }
            if (_Difference != 0)
            {
                throw new CryptographicException("The text is not encrypted with this password.");
            }

            using (Aes _Aes = Aes.Create())
            using (ICryptoTransform _Decryptor = _Aes.CreateDecryptor(_Key, _IV))
            {
                return Encoding.UTF8.GetString(_Decryptor.TransformFinalBlock(_Cipher, 0, _Cipher.Length));
            }
        }

        private static void DeriveKeys(string _Password, out byte[] _Key, out byte[] _IV, out byte[] _MacKey)
        {
            using (Rfc2898DeriveBytes _DeriveBytes = new Rfc2898DeriveBytes(_Password, private_Salt, 1000))
            {
                _Key = _DeriveBytes.GetBytes(32);
                _IV = _DeriveBytes.GetBytes(16);
                _MacKey = _DeriveBytes.GetBytes(32);
            }
        }

        private static byte[] GetMac(byte[] _MacKey, byte[] _Cipher)
        {
            using (HMACSHA256 _HMAC = new HMACSHA256(_MacKey))
            {
                return _HMAC.ComputeHash(_Cipher);
            }
        }
    }
}

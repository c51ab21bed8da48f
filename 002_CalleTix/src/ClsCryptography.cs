/*
 * Encrypts and decrypts text with DES, using a fixed key and IV built from ASCII strings, so text
 * produced by EncryptText can be restored by DecryptText. Text becomes UTF-16 bytes, passes
 * through a CryptoStream into memory, and travels as Base64.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using System.IO;

namespace CalleTix
{
    class ClsCryptography
    {

        /// <summary>
        /// Returns the DES ciphertext as Base64. With the provider's default CBC mode and PKCS7
        /// padding, a 3-character input (6 UTF-16 bytes) is padded to one 8-byte block, which gives
        /// 12 Base64 characters.
        /// </summary>
        public static String EncryptText(String pText)
        {
            DESCryptoServiceProvider des = new DESCryptoServiceProvider();
            des.Key = System.Text.Encoding.ASCII.GetBytes("KEY_HERE");
            des.IV = System.Text.Encoding.ASCII.GetBytes("IV__HERE");
            ICryptoTransform desencrypt = des.CreateEncryptor();
            byte[] encrypted = new UnicodeEncoding().GetBytes(pText);
            MemoryStream enMemoryStream = new MemoryStream();
            CryptoStream enCryptostream = new CryptoStream(enMemoryStream, desencrypt, CryptoStreamMode.Write);
            enCryptostream.Write(encrypted, 0, encrypted.Length);
            // FlushFinalBlock writes the padded last block; without it the output would lack its
            // final block.
            enCryptostream.FlushFinalBlock();
            return Convert.ToBase64String(enMemoryStream.ToArray());
        }

        /// <summary>
        /// Null or empty input returns an empty string. Other input must be Base64, or
        /// FromBase64String throws a FormatException.
        /// </summary>
        public static String DecryptText(String pText)
        {
            string strDecryptedText = string.Empty;
            if (!string.IsNullOrEmpty(pText))
            {
                DESCryptoServiceProvider des = new DESCryptoServiceProvider();
                des.Key = System.Text.Encoding.ASCII.GetBytes("KEY_HERE");
                des.IV = System.Text.Encoding.ASCII.GetBytes("IV__HERE");
                ICryptoTransform desdecrypt = des.CreateDecryptor();
                byte[] deCryptBytes = Convert.FromBase64String(pText);
                MemoryStream deMemoryStream = new MemoryStream();
                CryptoStream deCryptostream = new CryptoStream(deMemoryStream, desdecrypt, CryptoStreamMode.Write);
                deCryptostream.Write(deCryptBytes, 0, deCryptBytes.Length);
                deCryptostream.FlushFinalBlock();
                byte[] decrypted = deMemoryStream.ToArray();
                // Decodes as UTF-16 to match the UnicodeEncoding used in EncryptText.
                strDecryptedText = new UnicodeEncoding().GetString(decrypted);
            }
            return strDecryptedText;
        }
    }
}

/*
 * Decrypts base64 TripleDES ciphertext into UTF-8 text, taking the key from env as base64 and the
 * IV from env as ASCII bytes.
 */
using System;
using System.Text;
using System.Security.Cryptography;


namespace License
{
    class Encriptacion
    {
        /// <summary>
        /// Returns null instead of throwing for bad base64, a key or IV of the wrong length, or bad
        /// padding.
        /// </summary>
        public static string Desencriptar(string Texto)
        {
            try
            {
                byte[] iv = Encoding.ASCII.GetBytes(env.llaveEncriptación);
                byte[] key = Convert.FromBase64String(env.EncryptionKey);

                byte[] Array = Convert.FromBase64String(Texto);

                TripleDESCryptoServiceProvider tripleDes = new TripleDESCryptoServiceProvider();
                tripleDes.Key = key;
                tripleDes.IV = iv;

                ICryptoTransform cTransform = tripleDes.CreateDecryptor();
                byte[] resultArray = cTransform.TransformFinalBlock(Array, 0, Array.Length);
                return UTF8Encoding.UTF8.GetString(resultArray);
            }
            catch
            {
                return null;
            }
        }
    }
}

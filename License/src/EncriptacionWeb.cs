/*
 * Encrypts and decrypts the text exchanged with the licensing service using AES in CBC mode. Both
 * methods derive the same 32-byte key by hashing env.EncryptionKey with SHA-256 and use a 16-byte
 * zero IV. A change to the key derivation, IV, mode or text encoding must therefore be made in
 * both methods and on the server together.
 */
using System.IO;
using System.Text;
using System.Security.Cryptography;

namespace License
{
    class EncriptacionWeb
    {
        /// <summary>
        /// Text is encoded as ASCII, so characters outside it become '?' before encryption. Default
        /// PKCS7 padding fills whole 16-byte blocks: 20 input bytes give 32 cipher bytes, or 44
        /// base64 characters, and 16 bytes also give 32 because a full padding block is added.
        /// Equal inputs give equal output.
        /// </summary>
        public static string EncryptString(string plainText)
        {


            SHA256Managed sha256 = new SHA256Managed();
            byte[] hash = sha256.ComputeHash(Encoding.ASCII.GetBytes(env.EncryptionKey));
            byte[] iv = new byte[16];

            Aes aes = System.Security.Cryptography.Aes.Create();
            aes.Mode = CipherMode.CBC;
            byte[] k = new byte[32];
            System.Array.Copy(hash, 0, k, 0, 32);
            aes.Key = k;
            aes.IV = iv;

            MemoryStream memoryStream = new MemoryStream();

            ICryptoTransform aesEncryptor = aes.CreateEncryptor();
            CryptoStream cryptoStream = new CryptoStream(memoryStream, aesEncryptor, CryptoStreamMode.Write);

            byte[] plainBytes = Encoding.ASCII.GetBytes(plainText);

            cryptoStream.Write(plainBytes, 0, plainBytes.Length);

            cryptoStream.FlushFinalBlock();

            byte[] cipherBytes = memoryStream.ToArray();

            memoryStream.Close();
            cryptoStream.Close();

            string cipherText = System.Convert.ToBase64String(cipherBytes, 0, cipherBytes.Length);

            return cipherText;
        }

        /// <summary>
        /// Mirrors EncryptString; bad base64 throws FormatException, a wrong key or damaged data
        /// throws from FlushFinalBlock, and the finally closes the streams before the exception
        /// reaches the caller.
        /// </summary>
        public static string DecryptString(string cipherText)
        {
            SHA256Managed sha256 = new SHA256Managed();
            byte[] hash = sha256.ComputeHash(Encoding.ASCII.GetBytes(env.EncryptionKey));
            byte[] iv = new byte[16];

            Aes aes = System.Security.Cryptography.Aes.Create();
            aes.Mode = CipherMode.CBC;
            byte[] k = new byte[32];
            System.Array.Copy(hash, 0, k, 0, 32);
            aes.Key = k;
            aes.IV = iv;

            MemoryStream memoryStream = new MemoryStream();

            ICryptoTransform aesDecryptor = aes.CreateDecryptor();
            CryptoStream cryptoStream = new CryptoStream(memoryStream, aesDecryptor, CryptoStreamMode.Write);

            string plainText = string.Empty;

            try
            {
                byte[] cipherBytes = System.Convert.FromBase64String(cipherText);

                cryptoStream.Write(cipherBytes, 0, cipherBytes.Length);

                cryptoStream.FlushFinalBlock();

                byte[] plainBytes = memoryStream.ToArray();

                plainText = Encoding.ASCII.GetString(plainBytes, 0, plainBytes.Length);
            }
            finally
            {
                memoryStream.Close();
                cryptoStream.Close();
            }

            return plainText;
        }
    }
}

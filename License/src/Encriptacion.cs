using System;
using System.Text;
using System.Security.Cryptography;


namespace License
{
    class Encriptacion
    {
        public static string Desencriptar(string Texto)
        {
            try
            {
                byte[] keyArray = Encoding.ASCII.GetBytes(env.llaveEncriptación);
                byte[] Original = Convert.FromBase64String(env.EncryptionKey);

                byte[] Array = Convert.FromBase64String(Texto);

                TripleDESCryptoServiceProvider tripetripleDESCryptoServiceProviderdes = new TripleDESCryptoServiceProvider();
                tripetripleDESCryptoServiceProviderdes.Key = Original;
                tripetripleDESCryptoServiceProviderdes.IV = keyArray;

                ICryptoTransform cTransform = tripetripleDESCryptoServiceProviderdes.CreateDecryptor();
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

/*
 * Static settings read by the service classes: the base URL that endpoint names are appended to,
 * login credentials, key material for both ciphers, the DLL password and the expiry date, parsed
 * with the current culture.
 */
using System;

namespace License
{
    class env
    {
        public static string correoToken = "service@licensing.example";
        public static string passToken = "<TOKEN_PASSWORD>";
        public static string Url = "http://licensing.example/api/";
        public static string llaveEncriptación = "<TRIPLEDES_IV>";
        public static string EncryptionKey = "<ENCRYPTION_KEY>";
        public static string ClaveDll = "<DLL_PASSWORD>";
        public static DateTime FechaVenDll = System.Convert.ToDateTime("01/02/2022");
    }
}

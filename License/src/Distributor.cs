/*
 * Looks up a distributor channel by code on the licensing service and returns the reply as a
 * DataTable. MostrarCanal checks three gates in turn: the DLL password, the expiry from
 * ResultFecha and reachability from ConexionInternet. It then gets a bearer token from
 * tokenSeguridad, posts the code encrypted through EncriptacionWeb, and decrypts and converts the
 * reply. tokenSeguridad runs its own connectivity probe and login, so each lookup makes two probe
 * requests and a login before the lookup itself. Any failure along the way yields null.
 */
using System;
using System.Web;
using System.Data;
using System.Net;
using System.IO;
using System.Web.Script.Serialization;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace License
{
    public class Distributor
    {
        /// <summary>
        /// Returns null for every failure, the guard checks included, so the messages thrown below
        /// never reach the caller; a non-null table means the whole round trip succeeded.
        /// </summary>
        public DataTable MostrarCanal(string CodCanal, string PassDll)
        {

            try
            {
                // The local checks come first so they fail before any network traffic is made.
                if (env.ClaveDll != PassDll) throw new ArgumentException("El dll no se encutra disponible.");
                if (ResultFecha() <= 0) throw new ArgumentException("la versión del dll no se encuentra disponible.");
                if (!ConexionInternet()) throw new ArgumentException("Sin conexion a internet...");

                Canal canalInt = new Canal
                {
                    distributor = CodCanal
                };

                var request = (HttpWebRequest)WebRequest.Create(env.Url + "getDist");
                request.Method = "POST";
                request.ContentType = "application/json;charset=UTF-8";
                // The token is fetched before the body is written; if login fails tokenSeguridad
                // returns null and the concatenation sends just "Bearer " with no token.
                request.Headers["Authorization"] = "Bearer " + tokenSeguridad();
                request.PreAuthenticate = true;

                using (var streamWriter = new StreamWriter(request.GetRequestStream()))
                {
                    var Js = JsonConvert.SerializeObject(canalInt);
                    // The serialized channel is encrypted and wrapped, so the wire body is
                    // {"value":"<base64 ciphertext>"}, as in the other POST bodies.
                    var datosEnvio = new datosEnvio
                    {
                        value = EncriptacionWeb.EncryptString(Js)
                    };
                    var datos = JsonConvert.SerializeObject(datosEnvio);

                    streamWriter.Write(datos);
                    streamWriter.Flush();
                    streamWriter.Close();
                }

                var httpResponse = (HttpWebResponse)request.GetResponse();
                var streamReader = new StreamReader(httpResponse.GetResponseStream());
                var result = streamReader.ReadToEnd().Trim();
                // The reply body is itself base64 ciphertext; DecryptString throws on malformed
                // text or a key mismatch, which the catch turns into null.
                result = EncriptacionWeb.DecryptString(result);

                // Wrapping in brackets turns a single JSON object into a one-element array, the
                // shape the DataTable converter reads; e.g. {"name":"X"} becomes one row with a
                // name column.
                DataTable dt = (DataTable)JsonConvert.DeserializeObject("[" + result + "]", (typeof(DataTable)));

                return dt;
            }
            catch
            {
                return null;
            }
        }


        #region
        /// <summary>
        /// Logs in with the fixed service credentials and returns the token from the reply, or null
        /// on any failure; unlike the lookup reply, the login reply is read as plain JSON without
        /// decryption.
        /// </summary>
        private string tokenSeguridad()
        {
            try
            {
                if (!ConexionInternet()) throw new ArgumentException("Sin conexion a internet...");

                Login login = new Login()
                {
                    email = env.correoToken,
                    password = env.passToken
                };

                var request = (HttpWebRequest)WebRequest.Create(env.Url + "login");
                request.Method = "post";
                request.ContentType = "application/json;charset=UTF-8";

                using (var streamWriter = new StreamWriter(request.GetRequestStream()))
                {
                    var Js = JsonConvert.SerializeObject(login);
                    var datosEnvio = new datosEnvio
                    {
                        value = EncriptacionWeb.EncryptString(Js)
                    };
                    var json = JsonConvert.SerializeObject(datosEnvio);
                    streamWriter.Write(json);
                    streamWriter.Flush();
                    streamWriter.Close();
                }

                var httpResponse = (HttpWebResponse)request.GetResponse();
                var streamReader = new StreamReader(httpResponse.GetResponseStream());
                var result = streamReader.ReadToEnd().Trim();

                ResultToken token = new ResultToken();
                JavaScriptSerializer SerJson = new JavaScriptSerializer();

                token = SerJson.Deserialize<ResultToken>(result);
                return token.token;
            }
            catch
            {
                return null;
            }
        }
        #endregion



        #region
        /// <summary>
        /// Requests a fixed external HTTPS page; any exception, such as a timeout, DNS failure or
        /// HTTP error status, yields false, and a response that does arrive is closed to free its
        /// connection.
        /// </summary>
        private bool ConexionInternet()
        {
            Uri Url = new Uri("https://www.google.com/");
            System.Net.WebRequest WebRequest;
            WebRequest = System.Net.WebRequest.Create(Url);
            try
            {
                System.Net.WebResponse Response;
                Response = WebRequest.GetResponse();
                Response.Close();
                WebRequest = null;
                return true;
            }
            catch
            {
                WebRequest = null;
                return false;
            }

        }
        /// <summary>
        /// Whole days left until env.FechaVenDll, plus one; TimeSpan.Days truncates toward zero, so
        /// 10 days 5 hours ahead gives 11, 5 hours past gives 0 + 1 = 1 (still accepted), and 30
        /// hours past gives -1 + 1 = 0, which MostrarCanal rejects.
        /// </summary>
        private int ResultFecha()
        {
            DateTime FechaVen = env.FechaVenDll;
            DateTime Fecha = System.DateTime.Now;
            TimeSpan resultadorfecha = FechaVen - Fecha;
            int dias = resultadorfecha.Days + 1;
            return dias;
        }
        #endregion

    }

    /// <summary>
    /// Lookup payload; Newtonsoft keeps the property name as is, giving
    /// {"distributor":"&lt;code&gt;"}.
    /// </summary>
    internal class Canal
    {
        public string distributor { get; set; }
    }
}

/*
 * Queries licence details by serial from the licensing service, formats them as labelled lines and
 * also stores them in the public ApiSaint. ConsultarLic checks the DLL password, expiry and
 * connectivity, and gets a bearer token from token(). It then sends a GET with the serial in the
 * path and reads a plain JSON reply, unlike the encrypted replies in Licencia. The reply is read
 * twice: once for Status and Message, and once for the nested licence object in its third
 * top-level property. Exceptions come back as their message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.IO;
using System.Web.Script.Serialization;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace License
{
    public class Saint
    {
        private string Resultado = "";
        private Encriptacion Encriptacion = new Encriptacion();
        private JavaScriptSerializer SerJson = new JavaScriptSerializer();

        /// <summary>
        /// Keeps the last query's values between calls; success is set to true on success and never
        /// reset, so it stays true after a later failed query.
        /// </summary>
        public consultaApiSaint ApiSaint = new consultaApiSaint();

        /// <summary>
        /// Keys is compared with the DLL password; no argument is checked for emptiness, so an
        /// empty Licencia goes into the path as is.
        /// </summary>
        public string ConsultarLic(string Licencia, string Keys)
        {
            try
            {
                if (Keys != env.ClaveDll) throw new ArgumentException("El dll no se encutra disponible.");
                // Uses < 0 where the other classes use <= 0, so a ResultFecha of 0, from 24 up to
                // 48 hours past expiry, still passes here.
                if (ResultFecha()< 0) throw new ArgumentException("la versión del dll no se encuentra disponible.");
                if (!ConexionInternet()) throw new ArgumentException("Sin conexion a internet...");


                // The serial goes straight into the URL path and the request has no body, so no
                // encryption envelope is used.
                var request = (HttpWebRequest)WebRequest.Create(env.Url + "saint/" + Licencia);
                request.Method = "GET";
                request.ContentType = "application/json;charset=UTF-8";


                string paso1 = token();

                request.Headers["Authorization"] = "Bearer " + paso1;
                request.PreAuthenticate = true;

                // The reply is read as plain JSON without decryption.
                var httpResponse = (HttpWebResponse)request.GetResponse();
                var streamReader = new StreamReader(httpResponse.GetResponseStream());
                var result = streamReader.ReadToEnd().Trim();

                var sjson = result;




                JObject jo = JObject.Parse(sjson);
                List<JToken> jsontoken = jo.Children().ToList();

                string StrLegalId = "";
                int veces = 0;
                // JProperty.Count is 1 for each property, its single value, so veces counts
                // properties and the third one's value is captured. E.g.
                // {"Status":"0","Message":"ok","Data":{...}} makes StrLegalId the Data object's
                // JSON; this depends on position, not name.
                foreach (JProperty property in jsontoken)
                {
                    property.CreateReader();
                    veces += property.Count;

                    if (veces == 3)
                    {
                        StrLegalId = property.Value.ToString();
                    }


                }



                datosLicSaint datos = new datosLicSaint();

                datosLicSaint Enc = new datosLicSaint();

                // The full reply is read here only for Status and Message; the licence fields come
                // from StrLegalId below.
                datos = SerJson.Deserialize<datosLicSaint>(result);
                ApiSaint.StatusConsulta = datos.Status;
                ApiSaint.Mensaje = datos.Message;


                // Resultado starts with status and message, but a failure after this point returns
                // only the exception message.
                Resultado = "Estatus: " + ApiSaint.StatusConsulta + "\nMensaje de Api: " + ApiSaint.Mensaje + "\n";

                // Any status other than "0" counts as failure and its message becomes the return
                // value; ApiSaint still holds that status and message afterwards.
                if (ApiSaint.StatusConsulta != "0") throw new ArgumentException(ApiSaint.Mensaje);

                // The nested object is read with the same class; only its Legal* and License*
                // properties are used.
                Enc = SerJson.Deserialize<datosLicSaint>(StrLegalId);

                ApiSaint.success = true;
                ApiSaint.IdFiscal = Enc.LegalId;
                ApiSaint.Descrip = Enc.LegalName;
                ApiSaint.Direc = Enc.LegalAddress;
                ApiSaint.Telef = Enc.LegalPhone;
                ApiSaint.Email = Enc.LegalEmail;
                // Pais gets the mapped name and CodPais keeps the raw code, so an unknown code
                // leaves Pais empty while CodPais still holds it.
                ApiSaint.Pais = VerPais(Enc.LicenseCountry);
                ApiSaint.CodPais = Enc.LicenseCountry;
                // Convert.ToDateTime parses with the current culture; null gives
                // DateTime.MinValue, and unparsable text throws, so the parser's message is
                // returned.
                ApiSaint.FechaExp = System.Convert.ToDateTime(Enc.LicenseExpire);
                ApiSaint.StatusLic = Enc.LicenseStatus;
                // "0" becomes "0 Inactiva"; any other value, null included, gets " Activa"
                // appended, e.g. "1" gives "1 Activa" and null gives " Activa".
                if (ApiSaint.StatusLic == "0") ApiSaint.StatusLic = "0 Inactiva"; else ApiSaint.StatusLic = ApiSaint.StatusLic + " Activa";

                Resultado += "Empresa: " + ApiSaint.Descrip + "\n";
                Resultado += "Id Fiscal: " + ApiSaint.IdFiscal + "\n";
                Resultado += "Dirección: " + ApiSaint.Direc + "\n";
                Resultado += "Telefono: " + ApiSaint.Telef + "\n";
                Resultado += "Email: " + ApiSaint.Email + "\n";
                Resultado += "Pais: " + ApiSaint.Pais + "\n";
                Resultado += "Fecha Expiración: " + ApiSaint.FechaExp + "\n";
                Resultado += "Estatus Licencia: " + ApiSaint.StatusLic;

                return Resultado;
            }
            catch (Exception ex)
            {

                return ex.Message.ToString();
            }
        }

        /// <summary>
        /// Maps a country code to its name through exact string matches; an unknown code or null
        /// returns an empty string.
        /// </summary>
        private string VerPais(string CodPais)
        {
            string Pais = "";
            if (CodPais == "58") Pais = "Venezuela";
            if (CodPais == "57") Pais = "Colombia";
            if (CodPais == "51") Pais = "Perú";
            if (CodPais == "809") Pais = "República Dominicana";
            if (CodPais == "507") Pais = "Panamá";
            if (CodPais == "505") Pais = "Nicaragua";
            if (CodPais == "506") Pais = "Costa Rica";
            if (CodPais == "593") Pais = "Ecuador";
            return Pais;
        }

        #region
        /// <summary>
        /// Any exception from the GET to the fixed external page returns false, and a received
        /// response is closed.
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
        /// Days left until expiry plus one; see the check in ConsultarLic for how 0 is treated
        /// here.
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

        #region
        /// <summary>
        /// Same login as Licencia.token(): encrypted envelope out, plain JSON token back, and null
        /// on any failure, a failed probe included.
        /// </summary>
        private string token()
        {
            try
            {
                if (!ConexionInternet()) throw new ArgumentException("Sin conexion a internet...");

                Login login = new Login()
                {
                    email = env.correoToken,
                    password = env.passToken
                };


                var request = (HttpWebRequest)WebRequest.Create(env.Url+"login");
                request.Method = "post";
                request.ContentType = "application/json;charset=UTF-8";

                using (var streamWriter = new StreamWriter(request.GetRequestStream()))
                {
                    var Js = JsonConvert.SerializeObject(login);
                    Js = EncriptacionWeb.EncryptString(Js);
                    var datosEnvio = new datosEnvio
                    {
                        value = Js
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
                token = SerJson.Deserialize<ResultToken>(result);

                return token.token;

            }
            catch
            {
                return null;
            }
        }
        #endregion

    }

    /// <summary>
    /// One class serves both levels of the reply: Status and Message from the top level, and the
    /// Legal* and License* fields from the nested object.
    /// </summary>
    class datosLicSaint
    {
        public string Status { get; set; }
        public string Message { get; set; }
        public string LegalId { get; set; }
        public string LegalName { get; set; }
        public string LegalAddress { get; set; }
        public string LegalPhone { get; set; }
        public string LegalEmail { get; set; }
        public string LicenseCountry { get; set; }
        public string LicenseExpire { get; set; }
        public string LicenseStatus { get; set; }
    }

    /// <summary>
    /// Public result of ConsultarLic; FechaExp is already parsed, StatusLic carries its
    /// Activa/Inactiva suffix and Pais holds the mapped name.
    /// </summary>
    public class consultaApiSaint
    {
        public bool success { get; set; } = false;
        public string StatusConsulta { get; set; }
        public string Mensaje { get; set; }
        public string IdFiscal { get; set; }

        public string Descrip { get; set; }

        public string Direc { get; set; }

        public string Telef { get; set; }

        public string Email { get; set; }

        public string Pais { get; set; }

        public string CodPais { get; set; }

        public DateTime FechaExp { get; set; }

        public string StatusLic { get; set; }
    }
}

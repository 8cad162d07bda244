/*
 * Requests and verifies licences against the licensing service and turns each reply into a
 * readable multi-line string. ObtenerLic and ValidarLic follow the same path: they validate
 * arguments, check the DLL password, expiry and connectivity, and fetch a bearer token with
 * token(). Each then posts an encrypted payload, decrypts the reply, copies it into the public
 * resultadoLicInt and formats text from it. Instances keep state between calls, because
 * resultadoLicInt, datosLicInt and Resultado hold the last reply. Exceptions are returned as their
 * message, so callers get result text and error text through the same string.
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
    public class Licencia
    {

        /// <summary>
        /// Holds the last formatted result; an error branch that sets nothing returns whatever the
        /// previous call left here, which is null on a fresh instance.
        /// </summary>
        private string Resultado = null;
        private datosLicInt datosLicInt = new datosLicInt();
        private JavaScriptSerializer SerJson = new JavaScriptSerializer();
        /// <summary>
        /// Public copy of the last decoded reply, refreshed by both public methods, so callers can
        /// read fields such as DateEnd directly after a call instead of parsing the returned text.
        /// </summary>
        public resultadoLicInt resultadoLicInt = new resultadoLicInt();
        /// <summary>
        /// Requires a non-empty app code, serial, key, customer id, description and country; the
        /// distributor code and contact fields may be empty. The checks compare only against "", so
        /// a null argument passes them and goes into the payload as null.
        /// </summary>
        public string ObtenerLic(string CodApp, string NroSerial, string keySerial, string CodCanal, string RIF_Client, string Description, string Phone_Client, string CellPhone_Client, string Email_Client, string CodPais, string PassDll)
        {
            try
            {
                if (CodApp == "") throw new ArgumentException("El codigo de la aplicación no puede envuarse en blanco.");
                if (NroSerial == "") throw new ArgumentException("No existe licencia Saint.");
                if (keySerial == "") throw new ArgumentException("No existe key Saint.");
                if (RIF_Client == "") throw new ArgumentException("No existe rif, campo obligatorio.");
                if (Description == "") throw new ArgumentException("No existe razón social, campo obligatorio.");
                if (CodPais == "") throw new ArgumentException("No existe pais asignado, campo obligatorio.");

                // The DLL password and expiry are local checks and fail fast, and the connectivity
                // probe, a network call, runs last. Each failure surfaces as the return value,
                // e.g. a wrong PassDll returns the password message.
                if (env.ClaveDll != PassDll) throw new ArgumentException("El dll no se encutra disponible");
                if (ResultFecha() <= 0) throw new ArgumentException("la versión del dll no se encuentra disponible");
                if (!ConexionInternet()) throw new ArgumentException("Sin conexion a internet...");

              
                // Maps the arguments onto the lower-case JSON property names that Newtonsoft
                // writes for the license endpoint.
                dataClient InvSaint = new dataClient
                {
                    app = CodApp,
                    licenseSaint = NroSerial,
                    keySaint = keySerial,
                    distributor = CodCanal,
                    customer = RIF_Client,
                    description = Description,
                    phone = Phone_Client,
                    cellPhone = CellPhone_Client,
                    email = Email_Client,
                    country = CodPais
                };

                var request = (HttpWebRequest)WebRequest.Create(env.Url + "license");
                request.Method = "POST";
                request.ContentType = "application/json;charset=UTF-8";

                // The token is requested after the request object is created but before the body
                // is written; a null token leaves the header as just "Bearer ".
                string paso1 = token();

                request.Headers["Authorization"] = "Bearer " + paso1;
                request.PreAuthenticate = true;

                using (var streamWriter = new StreamWriter(request.GetRequestStream()))
                {
                    var Js = JsonConvert.SerializeObject(InvSaint);
                    var datosEnvio = new datosEnvio
                    {
                        value = EncriptacionWeb.EncryptString(Js)
                    };

                    // The body is the envelope {"value":"<base64 AES ciphertext>"}, with the
                    // dataClient JSON inside the ciphertext.
                    var cs = JsonConvert.SerializeObject(datosEnvio);

                    streamWriter.Write(cs);
                    streamWriter.Flush();
                    streamWriter.Close();
                }

                var httpResponse = (HttpWebResponse)request.GetResponse();
                var streamReader = new StreamReader(httpResponse.GetResponseStream());
                var result = streamReader.ReadToEnd().Trim();

                // The reply is ciphertext too; DecryptString throws on bad base64 or a key
                // mismatch.
                result = EncriptacionWeb.DecryptString(result);

                // Parsing throws for text that is not a JSON object, which sends a malformed reply
                // to the catch before any field is copied.
                JObject jo = JObject.Parse(result);
                List<JToken> jsontoken = jo.Children().ToList();

                // JavaScriptSerializer fills a new datosLicInt; fields missing from the reply stay
                // null and success stays false.
                this.datosLicInt = SerJson.Deserialize<datosLicInt>(result);
                // Fields are copied one by one, so a property added to datosLicInt reaches
                // resultadoLicInt only if a line is added here and in ValidarLic.
                this.resultadoLicInt.success = this.datosLicInt.success;
                this.resultadoLicInt.error = this.datosLicInt.error;
                this.resultadoLicInt.input = this.datosLicInt.input;
                this.resultadoLicInt.DistributorID = this.datosLicInt.DistributorID;
                this.resultadoLicInt.DateStart = this.datosLicInt.DateStart;
                this.resultadoLicInt.DateEnd = this.datosLicInt.DateEnd;
                this.resultadoLicInt.LicenseSaint = this.datosLicInt.LicenseSaint;
                this.resultadoLicInt.KeySaint = this.datosLicInt.KeySaint;
                this.resultadoLicInt.TypeLicense = this.datosLicInt.TypeLicense;

                string error = this.resultadoLicInt.error;
                string input = this.resultadoLicInt.input;

                // A null error means success; the text lists name: value lines separated by a
                // comma and newline, with success printed as True or False.
                if (error == null)
                {
                    Resultado = "success: " + this.resultadoLicInt.success + ",\n";
                    Resultado += "DistributorID: " + this.resultadoLicInt.DistributorID + ",\n";
                    Resultado += "DateStart: " + this.resultadoLicInt.DateStart + ",\n";
                    Resultado += "DateEnd: " + this.resultadoLicInt.DateEnd + ",\n";
                    Resultado += "LicenseSaint: " + this.resultadoLicInt.LicenseSaint + ",\n";
                    Resultado += "KeySaint: " + this.resultadoLicInt.KeySaint + ",\n";
                    Resultado += "TypeLicense: " + this.resultadoLicInt.TypeLicense;
                }
                else
                {
                    // Input, when present, overrides the code messages: error "app" with input "x"
                    // returns "x". Any other code with a null input sets nothing, so Resultado
                    // keeps its previous value.
                    if (error == "app") Resultado = "El codigo de la aplicación no se encuentra registrado";
                    if (error == "distributor") Resultado = "El codigo del distribuidor no se encuentra registrado";
                    if (input != null) Resultado = input;
                }

                return Resultado;
            }
            catch (Exception ex)
            {

                // Returns the message of any exception, the ArgumentException guards above
                // included, as the result text.
                return ex.Message.ToString();
            }


        }

        /// <summary>
        /// Checks an existing licence by app code and serial, with the same gates and round trip as
        /// ObtenerLic but posting a two-field payload to verifyLic.
        /// </summary>
        public string ValidarLic(string CodApp, string NroSerial, string PassDll)
        {
            try
            {
                // Only the app code and serial are required, and as in ObtenerLic a null passes
                // these checks.
                if (CodApp == "") throw new ArgumentException("El codigo de la aplicación no puede envuarse en blanco.");
                if (NroSerial == "") throw new ArgumentException("No existe licencia Saint.");

                if (env.ClaveDll != PassDll) throw new ArgumentException("El dll no se encutra disponible.");
                if (ResultFecha() <= 0) throw new ArgumentException("la versión del dll no se encuentra disponible.");
                if (!ConexionInternet()) throw new ArgumentException("Sin conexion a internet...");


                
                jsonLic jsonLic = new jsonLic
                {
                    app = CodApp,
                    licenseSaint = NroSerial
                };

                var request = (HttpWebRequest)WebRequest.Create(env.Url + "verifyLic");
                request.Method = "POST";
                request.ContentType = "application/json;charset=UTF-8";

                string paso1 = token();

                request.Headers["Authorization"] = "Bearer " + paso1;
                request.PreAuthenticate = true;

                using (var streamWriter = new StreamWriter(request.GetRequestStream()))
                {
                    var Js = JsonConvert.SerializeObject(jsonLic);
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

                result = EncriptacionWeb.DecryptString(result);
                JObject jo = JObject.Parse(result);
                List<JToken> jsontoken = jo.Children().ToList();

                // Same copy as in ObtenerLic, so resultadoLicInt reflects whichever of the two
                // methods ran last.
                this.datosLicInt = SerJson.Deserialize<datosLicInt>(result);
                this.resultadoLicInt.success = this.datosLicInt.success;
                this.resultadoLicInt.error = this.datosLicInt.error;
                this.resultadoLicInt.input = this.datosLicInt.input;
                this.resultadoLicInt.DistributorID = this.datosLicInt.DistributorID;
                this.resultadoLicInt.DateStart = this.datosLicInt.DateStart;
                this.resultadoLicInt.DateEnd = this.datosLicInt.DateEnd;
                this.resultadoLicInt.LicenseSaint = this.datosLicInt.LicenseSaint;
                this.resultadoLicInt.KeySaint = this.datosLicInt.KeySaint;
                this.resultadoLicInt.TypeLicense = this.datosLicInt.TypeLicense;

                string error = this.resultadoLicInt.error;
                string input = this.resultadoLicInt.input;

                if (error == null)
                {
                    // Success text here uses newlines without commas, unlike ObtenerLic, so code
                    // that parses both outputs must handle both forms.
                    Resultado = "success: " + this.resultadoLicInt.success + "\nDistributorID: " + this.resultadoLicInt.DistributorID + "\n";
                    Resultado += "DateStart: " + this.resultadoLicInt.DateStart + "\nDateEnd: " + this.resultadoLicInt.DateEnd + "\n";
                    Resultado += "LicenseSaint: " + this.resultadoLicInt.LicenseSaint + "\nKeySaint: " + this.resultadoLicInt.KeySaint + "\n";
                    Resultado += "TypeLicense: " + this.resultadoLicInt.TypeLicense;

                }
                else
                {
                    // Only "app" has its own message here, and a non-empty input overrides it;
                    // e.g. error "app" with input "" keeps the app message. An unknown code with
                    // empty input leaves Resultado unchanged.
                    if (error == "app") Resultado = "El codigo de la aplicación no se encuentra registrado";
                    if (!string.IsNullOrEmpty(input)) Resultado = input;
                }

                return Resultado;
            }
            catch (Exception ex)
            {

                return ex.Message.ToString();
            }

        }


        #region
        /// <summary>
        /// Logs in with the fixed service credentials inside the encrypted envelope and returns the
        /// token, or null on any failure; it runs its own connectivity probe, so each public call
        /// probes twice.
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


                var request = (HttpWebRequest)WebRequest.Create(env.Url + "login");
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
                // The login reply is not decrypted, unlike the license replies; a reply without a
                // token property yields null.
                token = SerJson.Deserialize<ResultToken>(result);

                return token.token;

            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Any exception from the GET to the fixed external page returns false, and a received
        /// response is closed to free its connection.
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
        /// Days until env.FechaVenDll plus one, with TimeSpan.Days truncating toward zero: 2 days 3
        /// hours ahead gives 3; 5 hours past gives 0 + 1 = 1, still accepted; 30 hours past gives
        /// -1 + 1 = 0, which the &lt;= 0 checks reject.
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

    #region
    /// <summary>
    /// Login payload, serialized as {"email":...,"password":...} and encrypted before sending.
    /// </summary>
    class Login
    {
        public string email { get; set; }
        public string password { get; set; }
    }
    /// <summary>
    /// Shape of the login reply; only token is read.
    /// </summary>
    class ResultToken
    {
        public string token { get; set; }
    }

    class dataClient
    {
        public string app { get; set; }
        public string licenseSaint { get; set; }
        public string keySaint { get; set; }
        public string distributor { get; set; }
        public string customer { get; set; }
        public string description { get; set; }
        public string phone { get; set; }
        public string cellPhone { get; set; }
        public string email { get; set; }
        public string country { get; set; }
    }

    /// <summary>
    /// Public mirror of datosLicInt; its properties must stay in step with the copy blocks in both
    /// public methods.
    /// </summary>
    public class resultadoLicInt
    {
        public bool success { get; set; }
        public string error { get; set; }
        public string input { get; set; }
        public string DistributorID { get; set; }
        public string DateStart { get; set; }
        public string DateEnd { get; set; }
        public string LicenseSaint { get; set; }
        public string KeySaint { get; set; }
        public string TypeLicense { get; set; }
    }
    /// <summary>
    /// Target for the decrypted reply: error holds a code compared against "app" and "distributor",
    /// input a text returned as is, and the rest the licence data.
    /// </summary>
    class datosLicInt
    {
        public bool success { get; set; }
        public string error { get; set; }
        public string input { get; set; }
        public string DistributorID { get; set; }
        public string DateStart { get; set; }
        public string DateEnd { get; set; }
        public string LicenseSaint { get; set; }
        public string KeySaint { get; set; }
        public string TypeLicense { get; set; }
    }

    /// <summary>
    /// Payload for verifyLic: app code and serial only.
    /// </summary>
    class jsonLic
    {
        public string app { get; set; }
        public string licenseSaint { get; set; }

    }


    /// <summary>
    /// Envelope for every POST body here; value holds the base64 AES ciphertext of the real
    /// payload.
    /// </summary>
    class datosEnvio
    {
        public string value { get; set; }
    }

    #endregion

}

/*
 * Builds the authentication headers for the card-conciliation API and converts failures into
 * exceptions. Each header set pairs the bearer application key with a fresh random string and that
 * string's HMAC-SHA512 signature under the secret key. The error helpers read a JSON problem body
 * when there is one, and they always throw.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ConciliadorasCartoes.Stone.Entidades;
using Jalritor.Integracoes.ConciliadorasCartoes.Stone.Model;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Stone
{
    internal static class StoneHelper
    {
        internal static List<ParameterHeader> RetornaParameterHeader(ConfiguracoesStone configuracoesStone)
        {
            // Sets TLS 1.2 for the whole process before this integration sends any request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            List<ParameterHeader> parametros = new List<ParameterHeader>();

            string stringAletoria = GerarStringAleatoriaHMAC();
            string authorizationSignature = RetornaSignatureHeader(configuracoesStone.SecretKey, stringAletoria);

            parametros.Add(new ParameterHeader() { Name = "Authorization", Value = $"Bearer {configuracoesStone.ClientApplicationKey}" });
            parametros.Add(new ParameterHeader() { Name = "X-Authorization-Raw-Data", Value = stringAletoria });
            parametros.Add(new ParameterHeader() { Name = "X-Authorization-Encrypted-Data", Value = authorizationSignature });

            return parametros;
        }

        /// <summary>
        /// 128 random bytes in Base64 make a 172-character string, which is sent as raw data and
        /// also signed.
        /// </summary>
        private static string GerarStringAleatoriaHMAC()
        {
            byte[] secretKey = new byte[128];
            new RNGCryptoServiceProvider().GetBytes(secretKey);
            return Convert.ToBase64String(secretKey);
        }

        /// <summary>
        /// The UTF-8 bytes of the secret key are the HMAC key, and the UTF-8 bytes of the Base64
        /// text are the message. The 64-byte digest is written as 128 upper-case hex digits.
        /// </summary>
        private static string RetornaSignatureHeader(string SecretKey, string stringAletoria)
        {
            using (var hmac = new HMACSHA512(Encoding.UTF8.GetBytes(SecretKey)))
            {
                var hashToBytes = hmac.ComputeHash(Encoding.UTF8.GetBytes(stringAletoria));
                var result = new StringBuilder();

                foreach (var b in hashToBytes)
                    result.Append(b.ToString("X2"));

                return result.ToString();
            }
        }

        /// <summary>
        /// This always throws. If the exception's message parses as an Error, the message becomes its
        /// instance field; otherwise the original exception is rethrown.
        /// </summary>
        internal static void TrataErro(Exception exception)
        {
            Error error;
            try
            {
                error = JsonHelper.DeserializeObject<Error>(exception.Message);
            }
            catch
            {
                throw exception;
            }
            throw new Exception(error.instance);
        }

        /// <summary>
        /// Uses the HTTP response body when there is one and the exception message otherwise, and
        /// passes it wrapped to the other overload, so a JSON body yields its instance field as the
        /// message.
        /// </summary>
        internal static void TrataErro(WebException webException)
        {
            string exceptionResponse = webException.Message;
            if (webException.Response != null)
            {
                using (StreamReader streamReader = new StreamReader(webException.Response.GetResponseStream()))
                {
                    exceptionResponse = streamReader.ReadToEnd();
                }
            }
            TrataErro(new Exception(exceptionResponse));
        }
    }
}

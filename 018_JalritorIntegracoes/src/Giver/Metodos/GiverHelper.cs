/*
 * Turns a failed order request into an Exception carrying the API's error text. The WebException
 * overload reads the response body when there is one and passes it, or else the exception message,
 * to the string overload. That overload tries to read the text as an OrderResponse and throws with
 * its result entries or error messages joined by newlines.
 */
using Evvavex.Serialization.Json;
using System;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.Giver.Metodos
{
    internal class GiverHelper
    {
        internal static void TratarErro(string exception)
        {
            Model.OrderResponse response = null;
            try
            {
                response = JsonHelper.DeserializeObject<Model.OrderResponse>(exception);
            }
            catch
            {
                // Text that cannot be read as an OrderResponse is thrown as it is, apart from the
                // stripping done in GeraException.
                GeraException(exception);
            }

            if (response != null)
            {
                // Result entries take precedence over error messages. If both are empty, nothing
                // is thrown and the method returns normally.
                if (response.result.Count > 0)
                    GeraException(string.Join(Environment.NewLine, response.result));
                else if (response.error?.message?.Count > 0)
                {
                    string mensagem = string.Join(Environment.NewLine, response.error.message);

                    // Swaps this one known error for a message that names the missing product
                    // unit.
                    if (mensagem.Contains("unit - campo obrigatório (string)"))
                        mensagem = "Unidade de Venda é Obrigatória no Produto";

                    GeraException(mensagem);
                }
            }
        }

        private static void GeraException(string exception)
        {
            // Removes square and curly brackets and the two-character text /t, then trims.
            throw new Exception(exception.Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim());
        }

        internal static void TratarErro(WebException webException)
        {
            string resultado = webException.Message;

            if (webException.Response != null)
            {
                using (StreamReader reader = new StreamReader(webException.Response.GetResponseStream()))
                {
                    resultado = reader.ReadToEnd();
                }
            }            

            TratarErro(resultado);
        }
    }
}

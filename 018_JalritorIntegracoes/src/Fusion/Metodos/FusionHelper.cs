/*
 * Both TratarErro overloads always end by throwing. A WebException yields its response body, or
 * its message when there is no response, and the string overload strips that text and throws it as
 * a plain Exception.
 */
using Jalritor.Integracoes.Fusion.Model;
using System;
using System.IO;
using System.Net;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Fusion.Metodos
{
    class FusionHelper
    {
        internal static void TratarErro(string exception)
        {
            GeraException(exception);
        }

        private static void GeraException(string exception)
        {
            // Only the characters shown and the two-character text "/t" go: [{"msg":"x"}] becomes
            // "msg":"x", and quotes and colons stay.
            throw new Exception(exception.Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim());
        }

        internal static void TratarErro(WebException webException)
        {
            var error = webException.Message;

            if (webException.Response != null)
            {
                using (StreamReader reader = new StreamReader(webException.Response.GetResponseStream()))
                {
                    error = reader.ReadToEnd();
                }
            }

            TratarErro(error);
        }

    }
}

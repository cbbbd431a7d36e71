/*
 * Turns an Azure DevOps failure into a plain Exception with a readable message; both overloads
 * always end by throwing, so a call to either never returns.
 */
using Jalritor.Integracoes.AzureDevops.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.AzureDevops
{
    internal static class AzureDevopsHelper
    {
        /// <summary>
        /// First treats the text as an API error body: if it deserializes, its message is thrown.
        /// If deserialization throws, two known authentication messages are swapped for Portuguese
        /// ones, matched case-insensitively through ToLower, and any other text is thrown trimmed.
        /// </summary>
        internal static void TrataErro(string exception)
        {
            Error json;
            try
            {
                json = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Error>(exception);
            }
            catch
            {
                if (exception.ToLower().Contains("tf400813: resource not available for anonymous access. client authentication required."))
                    exception = "O token informado não é valido!";
                else if (exception.ToLower().Contains("access denied: the personal access token used has expired."))
                    exception = "O seu token de acesso expirou! Será necessário gerar um novo token no Azure Devops.";
                
                throw new Exception(exception.Trim()); 
            }
            throw new Exception(json.message);
        }

        internal static void TrataErro(WebException webException)
        {
            string exception = webException.Message;
            // When the HTTP error response is present, its body replaces the exception's own
            // message, so the API's error text reaches the string overload.
            if (webException.Response != null)
            {
                var responseStream = webException.Response.GetResponseStream();
                using (var reader = new StreamReader(responseStream))
                {
                    exception = reader.ReadToEnd();
                }
            }
            TrataErro(exception);
        }

    }
}

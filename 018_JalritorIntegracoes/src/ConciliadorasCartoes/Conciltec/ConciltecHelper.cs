/*
 * Converts Conciltec API failures into exceptions and builds the authorization header for its
 * requests. The WebException overload reads the response body, or the exception message when there
 * is no response, and hands it to the string overload, which always throws and never returns a
 * string.
 */
using Jalritor.Integracoes.ConciliadorasCartoes.Conciltec.Entidades;
using Jalritor.Integracoes.ConciliadorasCartoes.Conciltec.Model;
using Jalritor.Util.API.Entidades;
using System;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Conciltec
{
    internal class ConciltecHelper
    {
        internal static string TrataErro(string exception)
        {
            string strMensagem = "";

            try
            {
                Conciltec.Model.Error error = Evvavex.Serialization.Json.JsonHelper.DeserializeObject<Conciltec.Model.Error>(exception);

                // Code and message are joined with no separator, e.g. code "E1" and message
                // "Falha" give "E1Falha"; a null inner error also ends up in the catch.
                strMensagem = strMensagem + string.Format("{0}{1}", error.error.code, error.error.message);
            }
            catch
            {
                // Text that does not parse as an error is thrown as it is, trimmed.
                throw new Exception(exception.Trim());
            }

            throw new Exception(strMensagem.Trim());
        }

        internal static string TrataErro(WebException webException)
        {
            string returnString = webException.Message;

            if (webException.Response != null)
                using (StreamReader reader = new StreamReader(webException.Response.GetResponseStream()))
                    returnString = reader.ReadToEnd();

            return TrataErro(returnString);
        }

        internal static ParameterHeader RetornaParameterHeader(ConfiguracoesConciltec configuracoesConciltec)
        {
            ParameterHeader retorno = new ParameterHeader();
            retorno.Name = "Authorization";
            retorno.Value = configuracoesConciltec.ApiKey;
            return retorno;
        }
    }
}

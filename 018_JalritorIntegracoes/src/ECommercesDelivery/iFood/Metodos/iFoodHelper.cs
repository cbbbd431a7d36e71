/*
 * Turns iFood API failures into the application's own exceptions with user-facing Portuguese
 * messages. The WebException overload reads the error response body when one exists and hands it
 * to the string overload. That overload tries to parse the text as an Error with error and message
 * fields. It matches known substrings in a fixed order: error codes first, then the optional
 * caller message for HTTP 409 and 403, then message texts. Every path ends in a throw, so control
 * never returns to the caller.
 */
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Evvavex.Serialization.Json;
using System;
using System.Net;
using System.IO;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    internal class iFoodHelper
    {
        internal static void TrataErro(string exception, string exceptionMessage = "")
        {
            Error error;

            try
            {
                error = JsonHelper.DeserializeObject<Error>(exception);
            }
            catch
            {
                // Text that cannot be parsed as an Error is shown as it is, without square
                // brackets, braces or the literal "/t" sequence, and then trimmed.
                throw new RegraDeNegocioException($"Erro: {exception.Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim()}");
            }

            if (!string.IsNullOrEmpty(error?.error))
            {
                if (error.error.Contains("invalid_token"))
                    throw new TokenException("O seu token de acesso expirou!");
                else if (error.error.Contains("unauthorized"))
                    throw new RegraDeNegocioException("Acesso negado! Verifique suas configurações e tente novamente!");
            }

            // These checks apply only when a caller passes exceptionMessage; the WebException
            // overload passes an empty string.
            if (!string.IsNullOrEmpty(exceptionMessage) && exceptionMessage.Contains("O servidor remoto retornou um erro: (409) Conflito"))
                throw new RegraDeNegocioException($"Erro: {exceptionMessage}{Environment.NewLine}Possível causa: Produto já integrado à sua loja! Verifique!");
            else if (!string.IsNullOrEmpty(exceptionMessage) && exceptionMessage.Contains("O servidor remoto retornou um erro: (403) Proibido."))
                throw new RegraDeNegocioException($"Erro: {exceptionMessage}{Environment.NewLine}Possível causa: Credenciais de acesso incorretas! Verifique suas configurações na tela do Configurador E-Commerce/Delivery e tente novamente!");

            if (!string.IsNullOrEmpty(error?.message))
            {
                if (error.message.Contains("token expired"))
                    throw new TokenException("O seu token de acesso expirou!");
                else if (error.message.Contains("There is no base item with sku"))
                    throw new RegraDeNegocioException($"Item não encontrado na sua loja iFood para ser atualizado ou excluído! Verifique!");
                else if (error.message.Contains("The category with partner code") && error.message.Contains("couldn't be found"))
                    throw new RegraDeNegocioException($"Grupo do produto não localizado. Integre o grupo do produto na aba Grupos/Subgrupos e integre o produto novamente.");
                else if (error.message.Contains("is already linked with category"))
                    throw new RegraDeNegocioException($"Produto já vinculado à sua categoria/grupo na loja.");
            }

            // Fallback when nothing matched, including a parsed Error whose fields are empty or
            // not recognised; for example {"message":"x"} becomes Erro: "message":"x".
            throw new RegraDeNegocioException($"Erro: {exception.Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace("/t", "").Trim()}");
        }

        internal static void TrataErro(WebException webEx)
        {
            string exceptionMessage = webEx.Message;

            if (webEx.Response != null)
            {
                // The response body carries the JSON error details, unlike the generic
                // WebException message; when there is no response, the exception's own message is
                // used instead.
                using (var stream = new StreamReader(webEx.Response.GetResponseStream()))
                {
                    exceptionMessage = stream.ReadToEnd();
                }
            }

            TrataErro(exceptionMessage, "");
        }
    }
}

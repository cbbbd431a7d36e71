/*
 * Shared HTTP plumbing for the Mercos endpoints: Get pages through a listing, Post and Put send
 * JSON, and the TratarErro overloads turn an error body into an exception. Every request runs
 * inside a loop with its own MercosThrottling. On HTTP 429 it sleeps and asks for a repeat; on any
 * other error it rethrows. Callers therefore get either a result or an exception. Imagem, Nota and
 * Precos wrap Post or Put in a try and hand the caught WebException or its message to TratarErro
 * to get a readable message.
 */
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Model = Jalritor.Integracoes.ECommerces.Mercos.Model;

namespace Jalritor.Integracoes.ECommerces.Mercos.Metodos
{
    internal class MercosHelper
    {
        internal static void TratarErro(WebException webException)
        {
            var exception = TratarWebException(webException);
            TratarErro(exception);
        }

        /// <summary>
        /// Parses the text as a Mercos Erro and throws its mensagem followed by a flattened erros.
        /// Text that doesn't deserialize is rethrown unchanged. If the text parses but both fields
        /// are empty, nothing is thrown and the caller carries on.
        /// </summary>
        internal static void TratarErro(string exception)
        {
            Model.Erro erro;
            try
            {
                erro = JsonHelper.DeserializeObject<Model.Erro>(exception);
            }
            catch
            {
                throw new Exception(exception);
            }

            var mensagemErro = string.Empty;
            if (erro != null)
            {
                if (erro.mensagem != null) mensagemErro += erro.mensagem;
                // erros can be any JSON value. Its text form has brackets, braces and newlines
                // stripped, so nested lists or objects read as one line after mensagem.
                if (erro.erros != null)
                    mensagemErro += " " + erro.erros.ToString().Replace("[", "").Replace("]", "").Replace("{", "").Replace("}", "").Replace(@"/t", "").Replace(Environment.NewLine, "").Trim();
            }

            if (!string.IsNullOrWhiteSpace(mensagemErro)) throw new Exception(mensagemErro);
        }

        /// <summary>
        /// Returns the response body of a failed request when the server sent one, otherwise the
        /// exception's own message. The body is what carries Mercos's JSON error or throttling
        /// data.
        /// </summary>
        internal static string TratarWebException(WebException webException)
        {
            var mensagemErro = webException.Message;
            if (webException.Response != null)
            {
                using (var responseStream = new StreamReader(webException.Response.GetResponseStream()))
                {
                    mensagemErro = responseStream.ReadToEnd();
                }
            }

            return mensagemErro;
        }

        /// <summary>
        /// Collects every page of a listing. Passing null starts from a fixed early alterado_apos,
        /// so the whole history is read. A dictionary passed in by the caller is modified in place
        /// as the pages advance.
        /// </summary>
        internal static List<T> Get<T>(string urlWebService, string apiUrl, List<ParameterHeader> parameterHeader, Dictionary<string, object> parametros = null)
        {
            var lista = new List<T>();
            if (parametros == null)
            {
                parametros = new Dictionary<string, object>() { { "alterado_apos", "2000-01-01 00:00:00" } };
            }

            bool limitouRegistros;
            do
            {
                limitouRegistros = false;
                var response = GetWithHeaders(urlWebService, apiUrl, parameterHeader, parametros);
                // The server sets this header to 1 when it cut the result short. Any other value,
                // or no header at all, ends the loop after this page.
                if (response.Headers.Contains("MEUSPEDIDOS_LIMITOU_REGISTROS"))
                {
                    string headerValue = response.Headers.GetValues("MEUSPEDIDOS_LIMITOU_REGISTROS").FirstOrDefault();
                    limitouRegistros = ConversorHelper.Int(headerValue) == 1;
                }

                var retorno = JsonHelper.DeserializeObjectList<T>(response.Json);

                // The next page starts from the ultima_alteracao of the last record received.
                // When the filters have no alterado_apos, it is added so the next page can be read.
                if (limitouRegistros)
                {
                    // Reflection reads ultima_alteracao from the page's last item. A T without
                    // that property yields an empty string.
                    parametros["alterado_apos"] = retorno.Last()?.GetType()?.GetProperty("ultima_alteracao")?.GetValue(retorno.Last()) ?? "";
                }

                lista.AddRange(retorno);
            }
            while (limitouRegistros);

            return lista;
        }

        private static ResponseWithHeaders GetWithHeaders(string urlWebService, string apiUrl, List<ParameterHeader> parameterHeader, Dictionary<string, object> parametros)
        {
            // A fresh MercosThrottling is created per request, so each call gets its own three
            // retries.
            var throttling = new MercosThrottling();
            var response = new ResponseWithHeaders();
            do
            {
                throttling.RepetirOperacao = false;
                try
                {
                    response = new Comunicacao(urlWebService, apiUrl, "").asParameterHeader(parameterHeader).GetAsyncWithHeaders(parametros);
                }
                catch (WebException ex)
                {
                    throttling.TratarThrottling(ex);
                }
                catch (Exception ex)
                {
                    throttling.TratarThrottling(ex);
                }
            } while (throttling.RepetirOperacao);

            return response;
        }

        internal static string Post(string urlWebService, string apiUrl, List<ParameterHeader> parameterHeader, string json, Dictionary<string, object> parametros = null)
        {
            var throttling = new MercosThrottling();
            var retornoId = string.Empty;
            ResponseWithHeaders response = new ResponseWithHeaders();
            do
            {
                throttling.RepetirOperacao = false;
                try
                {
                    response = new Comunicacao(urlWebService, apiUrl, "").asParameterHeader(parameterHeader).PostJsonAsyncWithHeaders(json, parametros);
                }
                catch (WebException ex)
                {
                    throttling.TratarThrottling(ex);
                }
                catch (Exception ex)
                {
                    throttling.TratarThrottling(ex);
                }
            } while (throttling.RepetirOperacao);

            // The new record's id comes back in the MeusPedidosID header, not in the body. Without
            // that header the result is an empty string.
            if (response.Headers.Contains("MeusPedidosID")) retornoId = response.Headers.GetValues("MeusPedidosID").FirstOrDefault();
            return retornoId;
        }

        internal static string Put(string urlWebService, string apiUrl, List<ParameterHeader> parameterHeader, string json, Dictionary<string, object> parametros = null)
        {
            var throttling = new MercosThrottling();
            var retorno = string.Empty;
            do
            {
                throttling.RepetirOperacao = false;
                try
                {
                    // Unlike Post, Put returns the response body rather than a header id.
                    retorno = new Comunicacao(urlWebService, apiUrl, "").asParameterHeader(parameterHeader).PutJsonAsync(json, parametros);
                }
                catch (WebException ex)
                {
                    throttling.TratarThrottling(ex);
                }
                catch (Exception ex)
                {
                    throttling.TratarThrottling(ex);
                }
            } while (throttling.RepetirOperacao);
            return retorno;
        }
    }
}

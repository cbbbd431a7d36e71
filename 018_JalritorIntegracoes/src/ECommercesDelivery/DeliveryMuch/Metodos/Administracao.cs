/*
 * Sends restaurant-level changes as PATCH requests to "/companies/{merchant}", with a bearer
 * header built once in the constructor. Failures of any known kind are passed as text to
 * DeliveryMuchHelper.TrataErro, which throws a RegraDeNegocioException or TokenException. An
 * exception thrown from inside a catch block is not caught by the sibling catch clauses, so it
 * goes straight to the caller.
 */
using Evvavex.Serialization.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Model;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;

namespace Jalritor.Integracoes.ECommercesDelivery.DeliveryMuch.Metodos
{
    internal class Administracao
    {
        private string _urlComunicacao;
        private string _merchantID;
        private string _token;
        private List<ParameterHeader> _parameterHeaders;

        public Administracao(string urlComunicacao, string merchantID, string token)
        {
            _urlComunicacao = urlComunicacao;
            _merchantID = merchantID;
            _token = token;
            _parameterHeaders = new List<ParameterHeader>();
            // With a null token this header still goes out, with the value "Bearer ".
            _parameterHeaders.Add(new ParameterHeader() { Name = "authorization", Value = "Bearer " + token });
            // ServicePointManager is static, so this forces TLS 1.2 for every later connection the
            // process opens, not only these requests.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        }

        public void AlterarStatusRestaurante(bool fechar)
        {
            try
            {
                // For merchant "42" with fechar true, the path is "/companies/42/offline", and
                // with false it is "/companies/42/online". The body is empty and the response text
                // is ignored.
                String response = new Comunicacao(_urlComunicacao, "/companies/" + _merchantID + (fechar ? "/offline" : "/online"), "").asParameterHeader(_parameterHeaders).PatchJsonAsync(string.Empty);
            }
            catch (WebException ex)
            {
                string exception = ex.Message;
                // The server's error body usually carries the JSON that TrataErro parses, so it
                // replaces the generic WebException message when present.
                if (ex.Response != null)
                {
                    using (StreamReader resped = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exception = resped.ReadToEnd();
                    }
                }
                new DeliveryMuchHelper().TrataErro(exception);
            }
            catch(RequestException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (RegraDeNegocioException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (TokenException ex)
            {
                // Token expiry is rethrown wrapped so the caller can renew the token and retry.
                throw new TokenException(ex.Message, ex);
            }
        }

        public void AlterarTemposMediosEntregaBusca(int tempoEntrega, int tempoRetirada)
        {
            try
            {
                ChangeAverageTimesRequest request = new ChangeAverageTimesRequest();
                request.delivery_time = tempoEntrega;
                request.pickup_time = tempoRetirada;

                String requestJson = JsonHelper.SerializeObject(request);
                // Same company path with no suffix. The JSON body sets delivery_time and
                // pickup_time directly from the two arguments.
                String response = new Comunicacao(_urlComunicacao, "/companies/" + _merchantID, "").asParameterHeader(_parameterHeaders).PatchJsonAsync(requestJson);
            }
            catch (WebException ex)
            {
                string exception = ex.Message;
                if (ex.Response != null)
                {
                    using (StreamReader resped = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        exception = resped.ReadToEnd();
                    }
                }
                new DeliveryMuchHelper().TrataErro(exception);
            }
            catch (RequestException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (RegraDeNegocioException ex)
            {
                new DeliveryMuchHelper().TrataErro(ex.Message);
            }
            catch (TokenException ex)
            {
                throw new TokenException(ex.Message, ex);
            }
        }
    }
}

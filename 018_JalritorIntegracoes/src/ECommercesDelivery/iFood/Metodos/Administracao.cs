/*
 * Opens or closes the merchant on iFood by sending a PUT with a status JSON to
 * /v1.0/merchants/{MerchantID}/statuses. The bearer header is built once in the constructor and
 * reused on every call. Web, request and business-rule failures are passed to
 * iFoodHelper.TrataErro, and TokenException is rethrown to the caller.
 */
using System;
using System.Net;
using System.Collections.Generic;
using Jalritor.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Jalritor.Util.MensagemException;
using Jalritor.Integracoes.ECommercesDelivery.Excecao;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Metodos
{
    class Administracao
    {
        private String UrlComunicacao;
        private String MerchantID;
        private List<ParameterHeader> ListaParameterHeader;

        public Administracao(String urlComunicacao, String merchantID, String token)
        {
            UrlComunicacao = urlComunicacao;
            MerchantID = merchantID;

            ListaParameterHeader = new List<ParameterHeader>();
            // The token is fixed for the life of the instance, so a renewed token needs a new
            // Administracao.
            ListaParameterHeader.Add(new ParameterHeader { Name = "authorization", Value = "Bearer " + token });
        }

        public void AlterarStatusRestaurante(bool fechar, string motivo)
        {
            var statusRequest = new RestauranteStatusRequest();

            // For fechar = true the body carries UNAVAILABLE and the motivo text; for false it
            // carries AVAILABLE and reason stays null.
            if (fechar)
            {
                statusRequest.status = "UNAVAILABLE";
                statusRequest.reason = motivo;
            } else statusRequest.status = "AVAILABLE";

            try
            {
                var response = new RestauranteStatusResponse();

                String json = SerializacaoHelper.JsonSerialize(statusRequest);
                var request = new Comunicacao(UrlComunicacao, "/v1.0/merchants/" + MerchantID + "/statuses")
                                                  .asParameterHeader(ListaParameterHeader);

                String retorno = request.PutJsonAsync(json);
                response = SerializacaoHelper.JsonDeserialize<RestauranteStatusResponse>(retorno);
            }
            catch (WebException ex)
            {
                // Only the exception message is forwarded, with an empty second argument.
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Util.API.Exceptions.RequestException ex)
            {
                iFoodHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (TokenException ex)
            {
                // Rethrown as a new TokenException that wraps the original, so token failures
                // reach the caller instead of going through TrataErro.
                throw new TokenException(ex.Message, ex);
            }
        }
    }
}

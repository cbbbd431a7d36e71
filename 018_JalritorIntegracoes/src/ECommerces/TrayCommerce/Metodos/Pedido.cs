/*
 * Updates the tracking code, shipping date and status of an existing Tray Commerce order. Integrar
 * calls Put only when the order id converts to a positive integer. Put skips the request when none
 * of the three fields has a value. The PUT goes to /orders/{id} with the constructor's access
 * token, and replies other than 200 and HTTP errors go to TrayCommerceHelper.TrataErro. Integrar
 * rethrows token errors wrapped, and all other errors as plain exceptions.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Http;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Metodos
{
    internal class Pedido
    {
        string urlComunicacao;
        Dictionary<string, object> dictionary;
        ECommerceConfiguracao eCommerceConfiguracao;
        public Pedido(string urlComunicacao, string token, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            dictionary = new Dictionary<string, object>() { { "access_token", token } };
            eCommerceConfiguracao = configuracao;
        }

        public void Integrar(Entidades.Pedido pedido)
        {
            try
            {
                // An id that does not convert to a value above zero means no request is made and
                // nothing is thrown.
                if (ConversorHelper.Int(pedido.Id) > 0) this.Put(pedido);
            }
            catch (Excecao.TokenException tokenex)
            {
                throw new Excecao.TokenException(tokenex.Message, tokenex);
            }
            catch (Exception ex)
            {
                // Only the message survives; the original exception type and stack trace are
                // dropped.
                throw new Exception(ex.Message);
            }
        }

        private void Put(Entidades.Pedido pedido)
        {
            Order order = new Order();
            Response retorno = new Response();
            order.sending_code = pedido.CodigoRastreio;
            // The date is sent as yyyy-MM-dd; with no DataEnvio the field stays null and is
            // omitted by the serializer call below.
            order.sending_date = pedido.DataEnvio != null ? ((DateTime)pedido.DataEnvio).ToString("yyyy-MM-dd") : null;
            order.status_id = pedido.StatusId;
            // With nothing to change, no request is made and Integrar returns without error.
            if (order.status_id == null && order.sending_code == null && order.sending_date == null) return;
            try
            {
                // Null fields are ignored, so an order with only CodigoRastreio set sends just
                // sending_code and leaves status and date as they are on the server.
                string dados = JsonHelper.SerializeObject(order, Newtonsoft.Json.NullValueHandling.Ignore);
                string result = new Comunicacao(urlComunicacao, "/orders/" + pedido.Id, "").PutJsonAsync(dados, dictionary);

                retorno = JsonHelper.DeserializeObject<Response>(result);
                if (retorno.code != 200)
                {
                    throw new Exception(retorno.code + " " + retorno.message);
                }
            }
            catch (WebException webex)
            {
                string mensagem = webex.Message;
                if (webex.Response != null)
                    using (var stream = new StreamReader(webex.Response.GetResponseStream()))
                        mensagem = stream.ReadToEnd();

                TrayCommerceHelper.TrataErro(mensagem);
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
            }
        }
    }
}

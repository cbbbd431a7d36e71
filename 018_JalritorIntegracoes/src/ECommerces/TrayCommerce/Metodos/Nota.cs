/*
 * Sends an invoice (nota) to a Tray Commerce order, either creating it or updating the one already
 * attached. Integrar first asks the API for the order's invoices through Get. It then calls Post
 * when none is found or Put when one exists, and calls neither when the nota is marked Excluir.
 * Every request carries the constructor's access token in a shared dictionary and goes through
 * Comunicacao. Integrar rethrows token failures and records any other failure in nota.MensagemErro
 * instead of throwing.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model.OrderInvoices;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Http;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce.Metodos
{
    public class Nota
    {
        string urlComunicacao;
        /// <summary>
        /// Holds only access_token, set at construction, so a renewed token needs a new Nota
        /// instance.
        /// </summary>
        Dictionary<string, object> dictionary;
        ECommerceConfiguracao eCommerceConfiguracao;
        public Nota(string urlComunicacao, string token, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            dictionary = new Dictionary<string, object>();
            dictionary.Add("access_token", token);
            eCommerceConfiguracao = configuracao;
        }

        public Entidades.Nota Integrar(Entidades.Nota nota)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(nota.CodPedidosEcommerce)) throw new Exception("O ID de integração do pedido não foi informado.");

                // The id found, or empty, is stored on the nota before any write, so an excluded
                // nota still comes back with the remote id when one exists.
                nota.CodNotasIntegracao = Get(nota);
                if (string.IsNullOrWhiteSpace(nota.CodNotasIntegracao) && !nota.Excluir) Post(nota);
                else if (!string.IsNullOrWhiteSpace(nota.CodNotasIntegracao) && !nota.Excluir) Put(nota);
            }
            catch (Excecao.TokenException tokenex)
            {
                // Token failures are the only ones that leave Integrar as exceptions, and wrapping
                // keeps the original as InnerException.
                throw new Excecao.TokenException(tokenex.Message, tokenex);
            }
            catch (Exception ex)
            {
                // Every other failure, including the missing order id check above, is returned on
                // the nota rather than thrown.
                nota.MensagemErro = ex.Message;
            }

            return nota;
        }

        private void Post(Entidades.Nota nota)
        {
            Invoice invoice = new Invoice();
            Response retorno = new Response();
            invoice.issue_date = nota.DataEmissao.ToString("yyyy-MM-dd");
            invoice.number = nota.Numero.ToString();
            invoice.serie = nota.Serie;
            invoice.value = nota.Valor;
            invoice.key = nota.Chave;
            invoice.xml_danfe = nota.Xml_Danfe;

            try
            {
                string dados = JsonHelper.SerializeObject(invoice);
                string result = new Comunicacao(urlComunicacao, "/orders/" + nota.CodPedidosEcommerce + "/invoices", "").PostJsonAsync(dados, dictionary);

                retorno = JsonHelper.DeserializeObject<Response>(result);

                // Creation counts as success only on code 201, and the new invoice id becomes
                // CodNotasIntegracao, so later runs take the Put path.
                if (retorno.code == 201)
                {
                    nota.IntegradoEcommerce = true;
                    nota.CodNotasIntegracao = retorno.id.ToString();
                }
                else
                {
                    // This is thrown inside the try, so it is caught below and handed to TrataErro
                    // with the code and message.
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
        private void Put(Entidades.Nota nota)
        {
            Invoice invoice = new Invoice();
            invoice.issue_date = nota.DataEmissao.ToString("yyyy-MM-dd");
            invoice.number = nota.Numero.ToString();
            invoice.serie = nota.Serie;
            invoice.value = nota.Valor;
            invoice.key = nota.Chave;
            invoice.xml_danfe = nota.Xml_Danfe;
            try
            {
                // Null fields are left out of the JSON, so the update sends only the values the
                // nota has, unlike Post, which uses the default serializer call.
                string dados = JsonHelper.SerializeObject(invoice, Newtonsoft.Json.NullValueHandling.Ignore);
                var result = new Comunicacao(urlComunicacao, "/orders/" + nota.CodPedidosEcommerce + "/invoices/" + nota.CodNotasIntegracao, "").PutJsonAsync(dados, dictionary);

                Response retorno = JsonHelper.DeserializeObject<Response>(result);
                // Updates expect 200, not the 201 that Post checks for.
                if (retorno.code == 200)
                {
                    nota.IntegradoEcommerce = true;
                }
                else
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
        private string Get(Entidades.Nota nota)
        {
            try
            {
                var result = new Comunicacao(urlComunicacao, "/orders/" + nota.CodPedidosEcommerce + "/invoices", "").GetAsync(dictionary);

                Rootobject retorno = JsonHelper.DeserializeObject<Rootobject>(result);

                // Only the first invoice of the order is read, and its id decides between Put and
                // Post.
                return retorno.OrderInvoices[0].OrderInvoice.id;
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
                // Non-web failures are read as the API's JSON error in the message; a 404 means
                // the order has no invoice yet, and the empty id sends Integrar to Post.
                Erro erro = JsonHelper.DeserializeObject<Erro>(ex.Message);
                if (erro.code == 404)
                    return string.Empty;
                else
                    TrayCommerceHelper.TrataErro(ex);
            }

            return string.Empty;
        }
    }
}

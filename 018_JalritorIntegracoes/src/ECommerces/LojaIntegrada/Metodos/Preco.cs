/*
 * Sends a product's full and promotional price to the store's price endpoint. The constructor
 * fixes the base URL, the request parameters and the on/off switch. Integrar checks the switch and
 * turns failures into a returned message, while Put builds the body, issues the PUT, waits a
 * second and parses the reply. Errors inside Put go through LojaIntegradaHelper.TrataErro, which
 * always throws, so Put either completes or ends in an exception.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Model;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Threading;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Metodos
{
    internal class Preco
    {
        private string urlComunicacao;
        /// <summary>
        /// Holds the format and both keys; it is built once and passed unchanged with every PUT.
        /// </summary>
        private Dictionary<string, object> dictionary;
        private bool enviaPrecoProduto;

        public Preco(string urlComunicacao, string chaveApi, string chaveAplicacao, bool enviaPrecoProduto)
        {
            this.urlComunicacao = urlComunicacao;

            dictionary = new Dictionary<string, object>();
            dictionary.Add("format", "json");
            dictionary.Add("chave_api", chaveApi);
            dictionary.Add("chave_aplicacao", chaveAplicacao);

            this.enviaPrecoProduto = enviaPrecoProduto;
        }

        /// <summary>
        /// Does nothing when price sending is off. Only token errors are thrown; any other failure
        /// is returned as its message for the caller to record. Null means sent.
        /// </summary>
        public string Integrar(int codigoProdutoIntegracao, decimal preco, decimal precoPromocao)
        {
            if (enviaPrecoProduto)
            {
                try
                {
                    Put(codigoProdutoIntegracao, preco, precoPromocao);
                }
                catch (TokenException ex)
                {
                    throw new TokenException(ex.Message, ex);
                }
                catch (Exception ex)
                {
                    return ex.Message;
                }
            }
            return null;
        }

        private void Put(int codigoProdutoIntegracao, decimal preco, decimal precoPromocao)
        {
            var precoRequest = new PutPrecoRequest();
            var precoResponse = new PutPrecoResponse();

            precoRequest.cheio = preco;

            // Only a positive promotional price is set; zero or a negative value leaves
            // promocional at decimal's default of zero. For example, 100 and 80 send cheio 100 and
            // promocional 80. The field custo is never assigned here.
            if (precoPromocao > 0)
                precoRequest.promocional = precoPromocao;

            try
            {
                string requestJson = JsonHelper.SerializeObject(precoRequest);
                // The path ends in the product's integration id, for example "/produto_preco/123".
                string responseJson = new Comunicacao(urlComunicacao, "/produto_preco/" + codigoProdutoIntegracao.ToString()).PutJsonAsync(requestJson, dictionary);

                // Blocks for one second after each PUT, which spaces the requests when prices are
                // sent for many products.
                Thread.Sleep(1000);

                precoResponse = JsonHelper.DeserializeObject<PutPrecoResponse>(responseJson);
            }
            catch (WebException ex)
            {
                string details = ex.Message;

                // The body of an error-status response replaces the message so TrataErro sees the
                // store's JSON error. An exception raised from this catch leaves Put without
                // reaching the catch below.
                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        details = reader.ReadToEnd();
                    }
                }

                LojaIntegradaHelper.TrataErro(details);
            }
            catch (Exception e)
            {
                LojaIntegradaHelper.TrataErro(e);
            }
        }
    }
}

/*
 * Sends one product's stock quantity and restock setting to the store's stock endpoint. The
 * constructor fixes the base URL, the three request parameters and the on/off switch. Integrar
 * checks the switch and turns failures into a returned message, while Put builds the body, issues
 * the PUT, waits a second and parses the reply. Any failure inside Put is passed to
 * LojaIntegradaHelper.TrataErro, which throws on every path, so Put either completes or ends in an
 * exception.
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
    internal class Estoque
    {
        private string urlComunicacao;
        /// <summary>
        /// Parameters passed with every request: the response format and both keys. It is built
        /// once here and reused unchanged by each Put.
        /// </summary>
        private Dictionary<string, object> dictionary;
        private bool enviaEstoqueProduto;

        public Estoque(string urlComunicacao, string chaveApi, string chaveAplicacao, bool enviaEstoqueProduto)
        {
            this.urlComunicacao = urlComunicacao;

            dictionary = new Dictionary<string, object>();
            dictionary.Add("format", "json");
            dictionary.Add("chave_api", chaveApi);
            dictionary.Add("chave_aplicacao", chaveAplicacao);

            this.enviaEstoqueProduto = enviaEstoqueProduto;
        }   

        /// <summary>
        /// Does nothing when stock sending is turned off. A TokenException is rethrown so the
        /// caller can stop on bad credentials; any other failure is returned as its message for the
        /// caller to record, so one product's stock error does not halt the run. Null means sent.
        /// </summary>
        public string Integrar(int codigoProdutoIntegracao, int quantidadeEstoque, int tempoReposicao)
        {
            if (enviaEstoqueProduto)
            {
                try
                {
                    Put(codigoProdutoIntegracao, quantidadeEstoque, tempoReposicao);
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

        private void Put(int codigoProdutoIntegracao, int quantidadeEstoque, int tempoReposicao)
        {
            var estoqueRequest = new PutEstoqueRequest();
            var estoqueResponse = new PutEstoqueResponse();

            // A restock time of zero gives managed stock with fixed situation values. Any other
            // value, including a negative one, takes the else branch: for example, 5 gives
            // gerenciado false and 5 in both situacao_em_estoque and situacao_sem_estoque.
            if (tempoReposicao == 0)
            {
                estoqueRequest.gerenciado = true;
                estoqueRequest.situacao_em_estoque = 0;
                estoqueRequest.situacao_sem_estoque = -1;
            }
            else
            {
                estoqueRequest.gerenciado = false;
                estoqueRequest.situacao_em_estoque = tempoReposicao;
                estoqueRequest.situacao_sem_estoque = tempoReposicao;
            }

            estoqueRequest.quantidade = quantidadeEstoque;

            try
            {
                string requestJson = JsonHelper.SerializeObject(estoqueRequest);
                // The product's integration id forms the path, so 123 gives
                // "/produto_estoque/123". The returned string is parsed as the reply JSON below.
                string responseJson = new Comunicacao(urlComunicacao, "/produto_estoque/" + codigoProdutoIntegracao.ToString()).PutJsonAsync(requestJson, dictionary);

                // Blocks the calling thread for one second after each PUT, which spaces the
                // requests when Integrar is called in a loop over many products.
                Thread.Sleep(1000);

                // A reply that fails to parse lands in the general catch below and is rethrown
                // through TrataErro.
                estoqueResponse = JsonHelper.DeserializeObject<PutEstoqueResponse>(responseJson);
            }
            catch (WebException ex)
            {
                string details = ex.Message;

                // When the server answered with an error status, its body replaces the exception
                // message, so TrataErro can read the store's JSON error.
                if (ex.Response != null)
                {
                    using (StreamReader reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        details = reader.ReadToEnd();
                    }
                }

                // An exception thrown inside this catch is not caught by the sibling catch below;
                // it leaves Put and reaches Integrar.
                LojaIntegradaHelper.TrataErro(details);
            }
            catch (Exception e)
            {
                LojaIntegradaHelper.TrataErro(e);
            }
        }
    }
}

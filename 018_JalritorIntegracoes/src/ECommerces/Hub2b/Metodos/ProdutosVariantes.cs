/*
 * Pushes a product's variants to the Hub2b catalog. Integrar walks the variants. Those not marked
 * for exclusion are sent through setsku as a one-element Variation list. Those marked for
 * exclusion that already have an integration code are disconnected from every sales channel that
 * lists a price for their SKU. The results are written back onto each variant, as its integration
 * code or an EXCLUIR marker, and the same product object is returned. Requests authenticate with
 * the access token in the parameter dictionary.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Hub2b.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.Hub2b.Metodos
{
    internal class ProdutosVariantes
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        private ParameterHeader _parameterHeader;
        /// <summary>
        /// Holds the access_token captured at construction. A token renewed later in the
        /// configuration is not seen by this instance.
        /// </summary>
        private Dictionary<string, object> _parameters;

        public ProdutosVariantes(ECommerceConfiguracao configuracao)
        {
            _eCommerceConfiguracao = configuracao;

            _parameters = new Dictionary<string, object>()
            {
                { "access_token", _eCommerceConfiguracao.AccessTokenHub2b },
            };
        }

        /// <summary>
        /// Each variant first gets the parent's CodigoProdutoIntegracao, which becomes parentSKU in
        /// the setsku body. A variant marked Excluir with a blank CodigoVarianteIntegracao is
        /// skipped. An exception from any variant stops the loop and leaves the later variants
        /// untouched.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (var variante in produto.Variantes)
            {
                variante.CodigoIntegracaoProdutoPai = produto.CodigoProdutoIntegracao;

                if (!variante.Excluir)
                    CadastrarAtualizar(variante);
                else if (!string.IsNullOrWhiteSpace(variante.CodigoVarianteIntegracao) && variante.Excluir)
                    Deletar(variante);
            }

            return produto;
        }

        private void CadastrarAtualizar(ProdutoVariante produtoVariante)
        {
            try
            {
                var response = PostSetSku(MontaJsonCadastrarVariante(produtoVariante));
                // An error field in the reply raises a plain Exception, which neither catch below
                // handles, so it reaches the caller unchanged.
                if (!string.IsNullOrWhiteSpace(response.error))
                    throw new Exception(response.error);

                // The integration code matches the SKU that was sent: Cod "123" is registered as
                // "123P" and stored as "123P". An existing code is kept.
                if (string.IsNullOrWhiteSpace(produtoVariante.CodigoVarianteIntegracao))
                    produtoVariante.CodigoVarianteIntegracao = produtoVariante.Cod + "P";
            }
            catch (WebException ex)
            {
                Hub2bHelper.TrataErro(ex);
            }
            catch (RegraDeNegocioException ex) 
            { 
                Hub2bHelper.TrataErro(ex); 
            }
        }

        private void Deletar(ProdutoVariante produtoVariante)
        {
            try
            {
                // The code is cleared and the variant flagged with EXCLUIR in MensagemErro only
                // after every channel is disconnected. A failure leaves both as they were.
                PostDisconnectProduct(produtoVariante.CodigoVarianteIntegracao);
                produtoVariante.CodigoVarianteIntegracao = string.Empty;
                produtoVariante.MensagemErro = "EXCLUIR";
            }
            catch (WebException ex)
            {
                // When there is a response body, it is read in place of the exception message, so
                // TrataErro receives the server's error text to parse.
                string responseText = ex.Message;
                if (ex.Response != null)
                {
                    using (var stream = new System.IO.StreamReader(ex.Response.GetResponseStream()))
                    {
                        responseText = stream.ReadToEnd();
                    }
                }

                Hub2bHelper.TrataErro(responseText);
            }
            catch (Exception ex) 
            { 
                // This also receives the RegraDeNegocioException raised when no sales channel
                // lists the SKU.
                Hub2bHelper.TrataErro(ex);
            }
        }

        /// <summary>
        /// The specifications pair the row name with the row value and the column name with the
        /// column value, both with type 1.
        /// </summary>
        private string MontaJsonCadastrarVariante(ProdutoVariante produtoVariante)
        {
            List<Variation> variation = new List<Variation>();
            variation.Add(new Variation()
            {
                sku = produtoVariante.Cod + "P",
                parentSKU = produtoVariante.CodigoIntegracaoProdutoPai,
                name = produtoVariante.DescricaoGrade,
                specifications = new List<Specification>()
                                {
                                    new Specification()
                                    {
                                        name = produtoVariante.DescricaoLinhaGrade,
                                        value = produtoVariante.Linha,
                                        type = 1
                                    },
                                    new Specification()
                                    {
                                        name = produtoVariante.DescricaoColunaGrade,
                                        value = produtoVariante.Coluna,
                                        type = 1
                                    }
                                }
            });

            return JsonHelper.SerializeObject(variation);
        }

        private ProductResponse PostSetSku(string json)
        {            
            Comunicacao comunicacao = new Comunicacao(_eCommerceConfiguracao.WebService, $"catalog/product/setsku/{_eCommerceConfiguracao.IDTenantHub2b}", "");

            string response = comunicacao.PostJsonAsync(json, _parameters);

            return JsonHelper.DeserializeObject<ProductResponse>(response);
        }

        private void PostDisconnectProduct(string sku)
        {
            // The listprice lookup supplies the sales channels that hold this SKU. A zero total
            // stops before any disconnect is sent.
            var salesChennels = GetListPrices(sku);
            if (salesChennels.totalObjects == 0)
                throw new RegraDeNegocioException("Produto não encontrado para desconectar.");

            foreach (var salesChennel in salesChennels.response)
            {
                // Each channel gets its own request with the same one-item body naming the SKU. An
                // error in one reply stops the loop, and the channels already processed stay
                // disconnected.
                List<ProductDisconnectRequest> productDisconnectRequest = new List<ProductDisconnectRequest>()
                {
                    new ProductDisconnectRequest()
                    {
                         sourcesku = sku                         
                    }
                };            

                string json = JsonHelper.SerializeObject(productDisconnectRequest);

                Comunicacao comunicacao = new Comunicacao(_eCommerceConfiguracao.WebService, 
                    $"catalog/product/disconnectsku/{salesChennel.salesChannel}", "");

                string response = comunicacao.PostJsonAsync(json, _parameters);
                var retorno = JsonHelper.DeserializeObject<ProductResponse>(response);
                if (!string.IsNullOrWhiteSpace(retorno?.error))
                    throw new Exception(retorno.error);

            }      
        }
        
        public ListPrice GetListPrices(string sku)
        {
            Comunicacao comunicacao = new Comunicacao(_eCommerceConfiguracao.WebService, $"catalog/product/listprice/{sku}", "");

            string response = comunicacao.GetAsync(_parameters);

            return JsonHelper.DeserializeObject<ListPrice>(response);
        }
    }
}

/*
 * Pushes the price and stock of each catalog entry of a product to its listing through a PUT to
 * items/{code}. Integrar walks the product's Catalogos. For each entry, Atualizar builds the JSON
 * body and sends it with the ParameterHeader supplied at construction, and errors go through
 * MercadoLivreHelper.TratarErro. A TokenException stops the whole loop; any other failure is
 * appended to the product's MensagemErro, and the loop moves on to the next entry.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Net;
using System.Security.Cryptography;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Metodos
{
    public class Catalogo
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// The constructor overwrites this initializer with its argument, so passing null leaves
        /// the field null.
        /// </summary>
        private ParameterHeader _parameterHeader = new ParameterHeader();

        public Catalogo(ECommerceConfiguracao eCommerceConfiguracao, ParameterHeader parameterHeader)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            _parameterHeader = parameterHeader;
        }

        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            // Products flagged Excluir, or with no catalog entries, are returned unchanged.
            if (produto.Catalogos.Count > 0 && !produto.Excluir)
            {
                foreach (ProdutoCatalogo catalogo in produto.Catalogos)
                {
                    try
                    {
                        Atualizar(catalogo);
                    }
                    catch (TokenException ex)
                    {
                        throw new TokenException(ex.Message, ex);
                    }
                    catch (Exception ex)
                    {
                        // Messages are joined with no separator, e.g. failures "A" then "B" give
                        // "Catálogo: ACatálogo: B".
                        produto.MensagemErro = produto.MensagemErro + "Catálogo: " + ex.Message;
                    }
                }
            }

            return produto;
        }

        private void Atualizar(ProdutoCatalogo catalogo)
        {
            try
            {
                string json = MontaJsonAtualizarCatalogos(catalogo);

                ProductResponse productResponse = PutItems(catalogo.CodigoCatalogoIntegracao, json);
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex, false);
            }
            catch (Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message, false);
            }
        }

        private string MontaJsonAtualizarCatalogos(ProdutoCatalogo catalogo)
        {
            ProductPostRequest productPostRequest = new ProductPostRequest();

            // The lists are nulled, and nulls are ignored when serializing, so the body carries at
            // most price and available_quantity; the other fields are left null and omitted too.
            productPostRequest.pictures = null;
            productPostRequest.variations = null;
            productPostRequest.attributes = null;

            // A disabled setting leaves the field null, which drops it from the JSON; with both
            // settings off, the body has no fields at all.
            if (_eCommerceConfiguracao.EnviarPrecoProduto)
                productPostRequest.price = catalogo.Preco;
            else
                productPostRequest.price = null;

            if (_eCommerceConfiguracao.EnviarEstoqueProduto)
                productPostRequest.available_quantity = ConversorHelper.Int(catalogo.Estoque);
            else
                productPostRequest.available_quantity = null;

            return JsonHelper.SerializeObject(productPostRequest, Newtonsoft.Json.NullValueHandling.Ignore);
        }

        /// <summary>
        /// Unlike the token request in Acesso, this call attaches the configured parameter header.
        /// </summary>
        private ProductResponse PutItems(string codigoProdutoIntegracao, string json)
        {
            string result = new Comunicacao(
                _eCommerceConfiguracao.WebService,
                $"items/{codigoProdutoIntegracao}",
                ""
                ).asParameterHeader(_parameterHeader).PutJsonAsync(json);

            return JsonHelper.DeserializeObject<ProductResponse>(result);
        }
    }
}

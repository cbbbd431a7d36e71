/*
 * Sends a simple product (tipo "normal") to the store API, then syncs its stock and price.
 * Integrar picks a create, update or removal path from the product's local store id and its
 * Excluir flag. Whenever the product ends with a positive store id, Integrar passes that id to
 * Estoque and Preco. Post writes the id the API returns back onto the product, so a new product
 * gets stock and price in the same call. Every request carries the credential query parameters
 * built once in the constructor, and each create or removal pauses for a second afterwards.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.LojaIntegrada.Model;
using Jalritor.Util.API;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Metodos
{
    internal class Produto
    {                
        #region Propriedades

        private string urlComunicacao { get; set; }
        private string chaveApi { get; set; }
        private string chaveAplicacao { get; set; }
        /// <summary>
        /// Query parameters sent with every request: the format plus both keys. They are built once
        /// in the constructor and reused unchanged by Post and Delete.
        /// </summary>
        private Dictionary<string, object> dictionary { get; set; }
        /// <summary>
        /// Its flags decide whether Post sends the text, weight and dimension fields. Two further
        /// flags are handed to Estoque and Preco.
        /// </summary>
        private ECommerceConfiguracao eCommerceConfiguracao { get; set; }
        #endregion

        #region Métodos

        public Produto(string urlComunicacao, string chaveApi, string chaveAplicacao, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.chaveApi = chaveApi;
            this.chaveAplicacao = chaveAplicacao;

            dictionary = new Dictionary<string, object>();
            dictionary.Add("format", "json");
            dictionary.Add("chave_api", chaveApi);
            dictionary.Add("chave_aplicacao", chaveAplicacao);

            eCommerceConfiguracao = configuracao;
        }

        /// <summary>
        /// Routing: id 0 without Excluir posts, a positive id without Excluir updates, and Excluir
        /// removes whatever the id is. A negative id with Excluir false matches no branch. Failures
        /// other than TokenException are stored in MensagemErro instead of thrown, so the stock and
        /// price step still runs. The same product object is returned.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {            
            try
            {
                if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) == 0 && produto.Excluir == false)
                    this.Post(produto);
                else if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0  && produto.Excluir == false)
                    this.Put(produto);
                else if (produto.Excluir == true)
                    this.Delete(produto);
            }
            catch (Excecao.TokenException ex)
            {
                // Token errors are rethrown wrapped so the caller stops, instead of becoming a
                // per-product message.
                throw new Excecao.TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                produto.MensagemErro = ex.Message;
            }

            // Runs for an existing id as well as for one just assigned by Post. Each result
            // replaces MensagemErro only when it is non-null. If Estoque returns null and Preco
            // returns a message, Preco's message is kept; if both return null, an earlier routing
            // error stays.
            if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0)
            {
                var clEstoque = new Estoque(urlComunicacao, chaveApi, chaveAplicacao, eCommerceConfiguracao.EnviarEstoqueProduto);
                produto.MensagemErro = clEstoque.Integrar(ConversorHelper.Int(produto.CodigoProdutoIntegracao), ConversorHelper.Int(produto.QuantidadeEstoque), produto.TempoReposicao) ?? produto.MensagemErro;

                var clPreco = new Preco(urlComunicacao, chaveApi, chaveAplicacao, eCommerceConfiguracao.EnviarPrecoProduto);
                produto.MensagemErro = clPreco.Integrar(ConversorHelper.Int(produto.CodigoProdutoIntegracao), produto.Preco, produto.PrecoPromocao) ?? produto.MensagemErro;
            }
                        
            return produto;

        }
        
        /// <summary>
        /// Creates the product with Cod as external id and its text form as SKU, e.g. Cod 1520
        /// gives sku "1520". Text, weight and dimensions are sent only when their configuration
        /// flag is on.
        /// </summary>
        private void Post(Entidades.Produto produto)
        {            
            PostProdutoRequest ppr = new PostProdutoRequest();
            ProdutoResponse pr = new ProdutoResponse();

            ppr.id_externo = produto.Cod;
            ppr.sku = produto.Cod.ToString();
            ppr.nome = produto.Nome;
            if (eCommerceConfiguracao.EnviarTextoProduto) ppr.descricao_completa = produto.Texto;            
            ppr.ativo = produto.Ativo;
            ppr.destaque = false;
            if (eCommerceConfiguracao.EnviarPesoProduto) ppr.peso = produto.Peso;
            if (eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                // Dimensions pass through ConversorHelper.Int before they are sent.
                ppr.altura = ConversorHelper.Int(produto.Altura);
                ppr.largura = ConversorHelper.Int(produto.Largura);
                ppr.profundidade = ConversorHelper.Int(produto.Comprimento);
            }
            ppr.tipo = "normal";
            ppr.usado = false;
            ppr.removido = false;

            try
            {
                var json = JsonHelper.SerializeObject(ppr);
                var retorno = new Comunicacao(urlComunicacao, "/produto/").PostJsonAsync(json, dictionary);
                System.Threading.Thread.Sleep(1000); //Tratando rate limit
            
                pr = JsonHelper.DeserializeObject<ProdutoResponse>(retorno);
                // Storing the returned id here is what makes Integrar go on to stock and price for
                // a new product.
                produto.CodigoProdutoIntegracao = pr.id.ToString();
            }
            catch (WebException e)
            {
                // Uses the error response body when the server sent one, and the exception text
                // otherwise.
                string ret = e.Message;
                if (e.Response != null)
                {
                    using (var reader = new StreamReader(e.Response.GetResponseStream()))
                    {
                        ret = reader.ReadToEnd();
                    }
                }
                // If TrataErro throws, the exception reaches Integrar: a TokenException stays
                // fatal and anything else is recorded on the product.
                LojaIntegradaHelper.TrataErro(ret);
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }
        }

        private void Put(Entidades.Produto produto)
        {
           
        }

        /// <summary>
        /// Removal is a PUT that sets removido on the id found by SKU, not an HTTP DELETE.
        /// </summary>
        private void Delete(Entidades.Produto produto)
        {
            PutProdutoRequest ppr = new PutProdutoRequest();
            ProdutoResponse pr = new ProdutoResponse();
            // Looks up the store's copy by SKU on the first page, with up to 10 rows; only the
            // first match is used.
            ProdutoIntegradoFiltros filtros = new ProdutoIntegradoFiltros { PaginaCorrente = 0, RegistrosPorPagina = 10, SKU = produto.Cod.ToString() };
            ProdutoIntegradoRetorno listaProdutos = new LojaIntegrada(urlComunicacao, chaveApi, chaveAplicacao).RetornaProdutos(filtros);

            // Nothing found counts as a finished removal: the id is cleared and MensagemErro gets
            // the same EXCLUIR value as after a successful PUT.
            if(listaProdutos.ListaProdutosIntegrados.Count == 0)
            {
                produto.CodigoProdutoIntegracao = String.Empty;
                produto.MensagemErro = "EXCLUIR";
            }
            else
            {
                // Unlike Post, these fields are sent whatever the configuration flags are, and the
                // barcode is added as gtin.
                ppr.altura = ConversorHelper.Int(produto.Altura);
                ppr.ativo = produto.Ativo;
                ppr.largura = ConversorHelper.Int(produto.Largura);
                ppr.nome = produto.Nome;
                ppr.peso = produto.Peso;
                ppr.profundidade = ConversorHelper.Int(produto.Comprimento);
                ppr.gtin = produto.CodigoBarra;
                ppr.sku = produto.Cod.ToString();
                ppr.tipo = "normal";
                ppr.removido = true;

                try
                {
                    var json = JsonHelper.SerializeObject(ppr);
                    // The PUT targets the id the SKU search returned, not the id held locally.
                    var retorno = new Comunicacao(urlComunicacao, "/produto/" + listaProdutos.ListaProdutosIntegrados[0].CodigoProdutoIntegracao).PutJsonAsync(json, dictionary);
                    System.Threading.Thread.Sleep(1000); //Tratando rate limit

                    pr = JsonHelper.DeserializeObject<ProdutoResponse>(retorno);
                    // The local id is cleared only after the PUT returns without an exception; on
                    // failure it keeps its old value.
                    produto.CodigoProdutoIntegracao = String.Empty;
                    produto.MensagemErro = "EXCLUIR";
                }
                catch (WebException e)
                {
                    string ret = e.Message;
                    if (e.Response != null)
                    {
                        using (var reader = new StreamReader(e.Response.GetResponseStream()))
                        {
                            ret = reader.ReadToEnd();
                        }
                    }
                    LojaIntegradaHelper.TrataErro(ret);
                }
                catch (Exception ex)
                {
                    LojaIntegradaHelper.TrataErro(ex);
                }
            }
        }

        #endregion
    }
}

/*
 * Sends the parent of a product with variants (tipo "atributo") to the store, then syncs its stock
 * and price. The parent is created tied to one grade through a grades link built from
 * CodigoGradeIntegracao. Integrar routes by the local store id and the Excluir flag and keeps
 * failures other than TokenException on the product. Whenever a positive store id results,
 * Integrar calls Estoque and Preco with it. All requests carry the credential query parameters
 * built in the constructor, and creates and removals pause for a second afterwards.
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
    internal class ProdutoPai
    {
                
        #region Propriedades

        private string urlComunicacao { get; set; }
        private string chaveApi { get; set; }
        private string chaveAplicacao { get; set; }
        /// <summary>
        /// Query parameters (format and both keys) reused by every request from this instance.
        /// </summary>
        private Dictionary<string, object> dictionary { get; set; }
        /// <summary>
        /// Gates the text, weight and dimension fields in Post, and supplies the stock and price
        /// flags given to Estoque and Preco.
        /// </summary>
        private ECommerceConfiguracao eCommerceConfiguracao { get; set; }
        #endregion

        #region Métodos

        public ProdutoPai(string urlComunicacao, string chaveApi, string chaveAplicacao, ECommerceConfiguracao configuracao)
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
        /// An id of 0 without Excluir posts, a positive id without Excluir updates, and Excluir
        /// removes whatever the id is; a negative id with Excluir false matches no branch. Failures
        /// other than TokenException end up in MensagemErro, so the stock and price step still
        /// runs.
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
                // Token errors are rethrown wrapped, ending the caller's work instead of becoming
                // a product message.
                throw new Excecao.TokenException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                produto.MensagemErro = ex.Message;
            }

            // Each non-null result overwrites MensagemErro, so Preco's message wins over
            // Estoque's. When both return null, an earlier routing error is kept.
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
        /// Creates the parent with Cod as external id and its text form as SKU; optional fields
        /// follow the configuration flags.
        /// </summary>
        private void Post(Entidades.Produto produto)
        {            
            PostProdutoRequest ppr = new PostProdutoRequest();
            ProdutoResponse pr = new ProdutoResponse();

            // grades receives exactly one link, e.g. CodigoGradeIntegracao 12 gives
            // "/api/v1/grades/12".
            ppr.grades = new List<string>();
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
            ppr.tipo = "atributo";
            ppr.usado = false;
            ppr.grades.Add("/api/v1/grades/" + produto.CodigoGradeIntegracao.ToString());
            ppr.removido = false;

            try
            {
                var json = JsonHelper.SerializeObject(ppr);
                var retorno = new Comunicacao(urlComunicacao, "/produto/").PostJsonAsync(json, dictionary);
                System.Threading.Thread.Sleep(1000); //Tratando rate limit
            
                pr = JsonHelper.DeserializeObject<ProdutoResponse>(retorno);
                // The stored id is what lets Integrar continue to stock and price for a newly
                // created parent.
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
                // If TrataErro throws, Integrar's catch keeps a TokenException fatal and records
                // anything else on the product.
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
        /// Removal is a PUT with removido set on the id the SKU search finds, done only if it finds
        /// the product.
        /// </summary>
        private void Delete(Entidades.Produto produto)
        {
            PutProdutoRequest ppr = new PutProdutoRequest();
            ProdutoResponse pr = new ProdutoResponse();
            // Searches by SKU on the first page, up to 10 rows; only the first match is used.
            ProdutoIntegradoFiltros filtros = new ProdutoIntegradoFiltros { PaginaCorrente = 0, RegistrosPorPagina = 10, SKU = produto.Cod.ToString() };
            ProdutoIntegradoRetorno listaProdutos = new LojaIntegrada(urlComunicacao, chaveApi, chaveAplicacao).RetornaProdutos(filtros);

            // No match counts as already removed: the id is cleared and MensagemErro gets the same
            // EXCLUIR value as a successful removal.
            if(listaProdutos.ListaProdutosIntegrados.Count == 0)
            {
                produto.CodigoProdutoIntegracao = String.Empty;
                produto.MensagemErro = "EXCLUIR";
            }
            else
            {
                // Fields are sent whatever the configuration flags are, with the barcode as gtin
                // and the same grades link as Post.
                ppr.grades = new List<string>();
                ppr.altura = ConversorHelper.Int(produto.Altura);
                ppr.ativo = produto.Ativo;
                ppr.largura = ConversorHelper.Int(produto.Largura);
                ppr.nome = produto.Nome;
                ppr.peso = produto.Peso;
                ppr.profundidade = ConversorHelper.Int(produto.Comprimento);
                ppr.gtin = produto.CodigoBarra;
                ppr.sku = produto.Cod.ToString();
                ppr.tipo = "atributo";
                ppr.grades.Add("/api/v1/grades/" + produto.CodigoGradeIntegracao.ToString());
                ppr.removido = true;

                try
                {
                    var json = JsonHelper.SerializeObject(ppr);
                    // The path is "/produto/" followed by the id from the SKU search, not the id
                    // held locally.
                    var retorno = new Comunicacao(urlComunicacao, "/produto/" + listaProdutos.ListaProdutosIntegrados[0].CodigoProdutoIntegracao).PutJsonAsync(json, dictionary);
                    System.Threading.Thread.Sleep(1000); //Tratando rate limit

                    pr = JsonHelper.DeserializeObject<ProdutoResponse>(retorno);
                    // Cleared only after the PUT returns without an exception; on failure the old
                    // id stays.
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

/*
 * Creates and removes the variants (tipo "atributo_opcao") of a product already in the store, then
 * syncs stock and price for each variant. The parent's store id and the grade id are fixed in the
 * constructor, so every variant one instance handles links to the same parent and grade. Integrar
 * walks produto.Variantes and routes each variant by its own store id and Excluir flag. It keeps
 * going after a variant fails, unless the failure is a TokenException. Post writes the returned id
 * back to the variant, so stock and price for that variant run in the same pass.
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
    internal class ProdutoFilho
    {
           
        #region Propriedades

        private string urlComunicacao { get; set; }
        private string chaveApi { get; set; }
        private string chaveAplicacao { get; set; }
        /// <summary>
        /// Store id of the parent product; every variant's pai link is built from it.
        /// </summary>
        private int codigoProdutoIntegracao { get; set; }
        /// <summary>
        /// Store id of the grade, combined with each variant's CodigoVariacaoIntegracao to form the
        /// variacoes link.
        /// </summary>
        private int codigoGradeIntegracao { get; set; }
        /// <summary>
        /// Query parameters (format and both keys) sent with every request, built once in the
        /// constructor.
        /// </summary>
        private Dictionary<string, object> dictionary { get; set; }
        private ECommerceConfiguracao eCommerceConfiguracao { get; set; }
        #endregion

        #region Métodos

        public ProdutoFilho(string urlComunicacao, string chaveApi, string chaveAplicacao, int codigoProdutoIntegracao, int codigoGradeIntegracao, ECommerceConfiguracao configuracao)
        {
            this.urlComunicacao = urlComunicacao;
            this.chaveApi = chaveApi;
            this.chaveAplicacao = chaveAplicacao;
            this.codigoProdutoIntegracao = codigoProdutoIntegracao;
            this.codigoGradeIntegracao = codigoGradeIntegracao;

            dictionary = new Dictionary<string, object>();
            dictionary.Add("format", "json");
            dictionary.Add("chave_api", chaveApi);
            dictionary.Add("chave_aplicacao", chaveAplicacao);

            eCommerceConfiguracao = configuracao;
        }

        /// <summary>
        /// Uses the same routing as a single product: id 0 posts, a positive id updates, and
        /// Excluir removes. Returns the parent passed in, with each variant updated in place; an
        /// empty Variantes list returns it untouched. Failures other than TokenException go to that
        /// variant's MensagemErro.
        /// </summary>
        public Entidades.Produto Integrar(Entidades.Produto produto)
        {
            foreach (ProdutoVariante produtoFilho in produto.Variantes)
            {
                try
                {
                    if (ConversorHelper.Int(produtoFilho.CodigoVarianteIntegracao) == 0 && produtoFilho.Excluir == false)
                        this.Post(produtoFilho);
                    else if (ConversorHelper.Int(produtoFilho.CodigoVarianteIntegracao) > 0 && produtoFilho.Excluir == false)
                        this.Put(produtoFilho);
                    else if (produtoFilho.Excluir == true)
                        this.Delete(produtoFilho);
                }
                catch (Excecao.TokenException ex)
                {
                    // A token error ends the whole loop, so variants after the failing one are not
                    // processed.
                    throw new Excecao.TokenException(ex.Message, ex);
                }
                catch (Exception ex)
                {
                    produtoFilho.MensagemErro = ex.Message;
                }
                // Stock and price are keyed by the variant's own store id, while the replenishment
                // time comes from the parent product. Their failures are recorded on the parent, so
                // the variant's store id is still saved.
                if (ConversorHelper.Int(produtoFilho.CodigoVarianteIntegracao) > 0)
                {
                    var clEstoque = new Estoque(urlComunicacao, chaveApi, chaveAplicacao, eCommerceConfiguracao.EnviarEstoqueProduto);
                    produto.MensagemErro = clEstoque.Integrar(ConversorHelper.Int(produtoFilho.CodigoVarianteIntegracao), ConversorHelper.Int(produtoFilho.QuantidadeEstoque), produto.TempoReposicao) ?? produto.MensagemErro;

                    var clPreco = new Preco(urlComunicacao, chaveApi, chaveAplicacao, eCommerceConfiguracao.EnviarPrecoProduto);
                    produto.MensagemErro = clPreco.Integrar(ConversorHelper.Int(produtoFilho.CodigoVarianteIntegracao), produtoFilho.Preco, produtoFilho.PrecoPromocao) ?? produto.MensagemErro;
                }
            }
            return produto;
        }

        private void Post(ProdutoVariante produtoFilho)
        {
            PostProdutoRequest ppr = new PostProdutoRequest();
            ProdutoResponse pr = new ProdutoResponse();

            ppr.variacoes = new List<string>();
            ppr.sku = produtoFilho.Cod.ToString();
            // Name is parent name, line and optional column: "Camisa", "Azul" and "M" give "Camisa
            // Azul-M", and an empty Coluna gives "Camisa Azul".
            ppr.nome = produtoFilho.NomeProduto + " " + produtoFilho.Linha + (String.IsNullOrEmpty(produtoFilho.Coluna) ? "" : "-" + produtoFilho.Coluna);            
            ppr.ativo = produtoFilho.Ativo;
            if (eCommerceConfiguracao.EnviarPesoProduto) ppr.peso = produtoFilho.Peso;
            if (eCommerceConfiguracao.EnviarDimensoesProduto)
            {
                // Dimensions are copied as they are, without the ConversorHelper.Int step the
                // parent classes use.
                ppr.altura = produtoFilho.Altura;
                ppr.largura = produtoFilho.Largura;
                ppr.profundidade = produtoFilho.Comprimento;
            }
            // Links the variant to its parent as an API resource path, e.g. parent id 501 gives
            // "/api/v1/produto/501".
            ppr.pai = "/api/v1/produto/" + codigoProdutoIntegracao.ToString();
            ppr.tipo = "atributo_opcao";
            // Adds exactly one option link, e.g. grade 12 and variation 40 give
            // "/api/v1/grade/12/variacao/40".
            ppr.variacoes.Add(String.Format("/api/v1/grade/{0}/variacao/{1}", codigoGradeIntegracao.ToString(), produtoFilho.CodigoVariacaoIntegracao.ToString()));

            try
            {
                var json = JsonHelper.SerializeObject(ppr);
                var retorno = new Comunicacao(urlComunicacao, "/produto/").PostJsonAsync(json, dictionary);
                System.Threading.Thread.Sleep(1000); //Tratando rate limit

                pr = JsonHelper.DeserializeObject<ProdutoResponse>(retorno);
                // Saving the id here is what lets Integrar send stock and price for the new
                // variant.
                produtoFilho.CodigoVarianteIntegracao = pr.id.ToString();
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
                // If TrataErro throws, the exception reaches Integrar's per-variant catch:
                // TokenException ends the loop and anything else is recorded on the variant.
                LojaIntegradaHelper.TrataErro(ret);
            }
            catch (Exception ex)
            {
                LojaIntegradaHelper.TrataErro(ex);
            }
        }

        private void Put(ProdutoVariante produtoFilho)
        {
           
        }

        /// <summary>
        /// Finds the variant by SKU on the first page of up to 10 rows and uses only the first
        /// match. If nothing is found, the variant is treated as already removed. Both outcomes
        /// clear the variant's store id and set MensagemErro to EXCLUIR.
        /// </summary>
        private void Delete(ProdutoVariante produtoFilho)
        {
            PutProdutoRequest ppr = new PutProdutoRequest();
            ProdutoResponse pr = new ProdutoResponse();
            ProdutoIntegradoFiltros filtros = new ProdutoIntegradoFiltros { PaginaCorrente = 0, RegistrosPorPagina = 10, SKU = produtoFilho.Cod.ToString() };
            ProdutoIntegradoRetorno listaProdutos = new LojaIntegrada(urlComunicacao, chaveApi, chaveAplicacao).RetornaProdutos(filtros);

            if (listaProdutos.ListaProdutosIntegrados.Count == 0)
            {
                produtoFilho.CodigoVarianteIntegracao = String.Empty;
                produtoFilho.MensagemErro = "EXCLUIR";
            }
            else
            {

                // Repeats Post's name, parent link and option link, forces ativo to false, and
                // sends weight and dimensions whatever the configuration flags are.
                ppr.variacoes = new List<string>();
                ppr.altura = produtoFilho.Altura;
                ppr.ativo = false;
                ppr.largura = produtoFilho.Largura;
                ppr.nome = produtoFilho.NomeProduto + " " + produtoFilho.Linha + (String.IsNullOrEmpty(produtoFilho.Coluna) ? "" : "-" + produtoFilho.Coluna);
                ppr.peso = produtoFilho.Peso;
                ppr.profundidade = produtoFilho.Comprimento;
                ppr.pai = "/api/v1/produto/" + codigoProdutoIntegracao.ToString();
                ppr.tipo = "atributo_opcao";
                ppr.variacoes.Add(String.Format("/api/v1/grade/{0}/variacao/{1}", codigoGradeIntegracao.ToString(), produtoFilho.CodigoVariacaoIntegracao.ToString()));
                ppr.sku = produtoFilho.Cod;
                ppr.removido = true;

                try
                {
                    var json = JsonHelper.SerializeObject(ppr);
                    // The PUT uses the id found by the SKU search, not the variant's locally
                    // stored one.
                    var retorno = new Comunicacao(urlComunicacao, "/produto/" + listaProdutos.ListaProdutosIntegrados[0].CodigoProdutoIntegracao).PutJsonAsync(json, dictionary);
                    System.Threading.Thread.Sleep(1000); //Tratando rate limit

                    pr = JsonHelper.DeserializeObject<ProdutoResponse>(retorno);
                    // Cleared only once the PUT returns without an exception.
                    produtoFilho.CodigoVarianteIntegracao = String.Empty;
                    produtoFilho.MensagemErro = "EXCLUIR";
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

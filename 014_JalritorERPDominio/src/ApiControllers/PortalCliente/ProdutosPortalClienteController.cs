/*
 * Serves the customer-portal product catalogue over Web API, with four actions: a paged and sorted
 * product list, stock by lot for one product, a summary of chosen products with their parent
 * categories, and the images of one product. Every action first validates the request as a
 * PortalCliente call and then opens its own DataBaseEntities context. It hands query building to
 * the GetQuery helpers of this partial class, so the actions only page, group and shape the
 * results. A RegraDeNegocioException becomes a 400 carrying its message, and any other exception
 * becomes a 500.
 */
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Http;
using Evvavex.Util;
using static Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Enumerados;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    [RoutePrefix("api")]
    public partial class ProdutosPortalClienteController : ApiController
    {

        /// <summary>
        /// Returns one page of filtered products, sorted as requested, with duplicate display rows
        /// merged and the total row count attached.
        /// </summary>
        [HttpPost, Route("ProdutosPortalCliente")]
        public IHttpActionResult PostProdutos_V1([FromBody] ProdutosFiltros filtros)
        {
            DataBaseEntities db = null;

            try
            {
                // Validation runs before any input is checked or any database work starts, and
                // anything it throws reaches the catch blocks below.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);

                // Pages are numbered from one, which is what the Skip arithmetic further down
                // expects.
                if (filtros.Pagina <= 0)
                    return BadRequest(String.Format("A página de produtos informada deve ser maior que zero ({0}).", filtros.Pagina));

                db = new DataBaseEntities();
                EcommerceProdutos response = new EcommerceProdutos();
                List<Produtos> produtosPagina = new List<Produtos>();

                IQueryable<Produtos> produtos = GetQueryProdutos(db, filtros);


                // An Ordenacao of zero or less skips the switch. A value that RetornaEnum maps to
                // no listed sort falls to the default. Both cases order by available stock,
                // ascending.
                if (filtros.Ordenacao > 0)
                {
                    switch (filtros.Ordenacao.RetornaEnum<OrdenacaoProdutos>())
                    {

                        case OrdenacaoProdutos.MaiorPreco:
                            // The sort key is the effective price. The promotional price counts
                            // when it is positive and below the regular price, or when it is
                            // positive and the regular price is zero. Otherwise the regular price
                            // counts. Examples: Preco 10 with PrecoPromocao 8 gives 8; Preco 0
                            // with PrecoPromocao 5 gives 5; Preco 10 with PrecoPromocao 12 gives
                            // 10. Equal keys are ordered by description.
                            produtos = produtos.OrderByDescending(x => (x.PrecoPromocao < x.Preco) && (x.PrecoPromocao > 0) && (x.PrecoPromocao != 0) ? x.PrecoPromocao :
                                                                       ((x.PrecoPromocao > 0) && (x.Preco == 0) ? x.PrecoPromocao : x.Preco)).ThenBy(x => x.Descricao);
                            break;
                        case OrdenacaoProdutos.MenorPreco:
                            produtos = produtos.OrderBy(x => (x.PrecoPromocao < x.Preco) && (x.PrecoPromocao > 0) && (x.PrecoPromocao != 0) ? x.PrecoPromocao :
                                                                       ((x.PrecoPromocao > 0) && (x.Preco == 0) ? x.PrecoPromocao : x.Preco)).ThenBy(x => x.Descricao);
                            break;
                        case OrdenacaoProdutos.OrdemAlfabetica:
                            produtos = produtos.OrderBy(x => x.Descricao);
                            break;
                        default:
                            produtos = produtos.OrderBy(x => x.EstoqueDisponivel);
                            break;
                    }
                }
                else
                {
                    produtos = produtos.OrderBy(x => x.EstoqueDisponivel);
                }

                // The whole filtered and sorted result is loaded into memory here, so paging,
                // grouping and the total count run on this list.
                var produtosResumo = produtos.ToList();

                // A page size of zero means a single page holding every row. With 37 rows, page 1
                // returns all 37 and page 2 returns nothing.
                if (filtros.TamanhoPagina == 0)
                    filtros.TamanhoPagina = produtosResumo.Count();

                // With Pagina 3 and TamanhoPagina 20, this skips 40 rows and takes the next 20.
                produtosPagina = produtosResumo.Skip((filtros.Pagina - 1) * filtros.TamanhoPagina).Take(filtros.TamanhoPagina).ToList();


                // Rows on the page that share every display field collapse into one product, so a
                // page can hold fewer items than TamanhoPagina. Cod, category and ControlaGrade
                // come from the first row of each group. The image path is relative and uses that
                // first Cod as its folder.
                response.Produtos = produtosPagina
                                     .GroupBy(p => new { p.Descricao, p.EstoqueDisponivel, p.URLImagem, p.Preco, p.PrecoPromocao, p.QuantidadeProdutosEmbalagem, p.UnidadeVendaEmbalagem, p.UnidadeVenda })
                                     .Select(g => new Produtos()
                                     {
                                         Cod = g.Select(x => x.Cod).FirstOrDefault(),
                                         CodECommerceCategorias = g.Select(x => x.CodECommerceCategorias).FirstOrDefault(),
                                         Descricao = g.Key.Descricao,
                                         EstoqueDisponivel = g.Key.EstoqueDisponivel,
                                         URLImagem = !String.IsNullOrEmpty(g.Key.URLImagem) ? String.Format("../Imagens/Produtos/{0}/{1}", g.Select(x => x.Cod).FirstOrDefault(), g.Key.URLImagem) : String.Empty,
                                         Preco = g.Key.Preco,
                                         PrecoPromocao = g.Key.PrecoPromocao,
                                         QuantidadeProdutosEmbalagem = g.Key.QuantidadeProdutosEmbalagem,
                                         UnidadeVendaEmbalagem = g.Key.UnidadeVendaEmbalagem,
                                         UnidadeVenda = g.Key.UnidadeVenda,
                                         ControlaGrade = g.Select(x => x.ControlaGrade).FirstOrDefault()
                                     }).ToList();


                // The total counts the filtered rows before paging and grouping, so it can be
                // larger than the number of merged products a client sees across all pages.
                response.QuantidadeRegistros = produtosResumo.Count();

                return Ok(response);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }


        }

        /// <summary>
        /// Lists the stock of a single product split by lot, together with the number of entries.
        /// </summary>
        [HttpPost, Route("ProdutosEstoquesLotePortalCliente")]
        public IHttpActionResult PostProdutosEstoqueLote([FromBody] LotesEstoqueFiltros filtros)
        {

            DataBaseEntities db = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);

                // A positive product code is required before the database is touched.
                if (filtros.CodProduto <= 0)
                    return BadRequest(String.Format("O codigo do produto informado deve ser maior que zero ({0}).", filtros.CodProduto));


                db = new DataBaseEntities();
                EcommerceLotesEstoque response = new EcommerceLotesEstoque();
                List<LotesEstoque> resultados = new List<LotesEstoque>();


                IQueryable<LotesEstoque> resultado = GetQueryProdutosEstoquesLote(db, filtros);

                resultados = resultado.ToList();

                response.ProdutosEstoque = resultados;
                // The count is taken by running the query again, not from the list already loaded.
                response.QuantidadeRegistros = resultado.Count();

                return Ok(response);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }


        /// <summary>
        /// Returns merged summary data for an explicit list of product codes, plus the parent
        /// categories of each merged product.
        /// </summary>
        [HttpPost, Route("ProdutosResumoPortalCliente")]
        public IHttpActionResult PostProdutosResumo_V1([FromBody] ProdutosFiltros filtros)
        {
            DataBaseEntities db = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);

                db = new DataBaseEntities();
                List<Produtos> response = new List<Produtos>();
                EcommerceProdutos response2 = new EcommerceProdutos();
                List<Int32> categoriasPai = new List<Int32>();
                List<Int32> configuracoesECommerceCategoria = new List<Int32>();

                // An empty code list is rejected with a 400 before any query is built.
                if (filtros.CodigosProdutos.Count() == 0)
                    return BadRequest("Nenhum produto informado para consultar dados.");

                // The e-commerce configuration is loaded first because the summary query needs it,
                // and so does the later category lookup through OrigemCategorias.
                TAB_ECommerce objConfiguracoes = new PesquisarECommerce(db).Pesquisar(filtros.CodECommerce);

                IQueryable<Produtos> produtos = GetQueryProdutosResumo(db, objConfiguracoes, filtros);
                response = produtos.ToList();

                // The grouping key uses the e-commerce description when one is set and the regular
                // description otherwise. Two products that show the same text, stock, prices and
                // units therefore merge into one entry, which takes the Cod and category of its
                // first row.
                response2.Produtos = response.GroupBy(p => new { Descricao = !String.IsNullOrEmpty(p.DescricaoProdutoECommerce) ? p.DescricaoProdutoECommerce : p.Descricao, p.EstoqueDisponivel, p.Preco, p.PrecoPromocao, p.QuantidadeProdutosEmbalagem, p.UnidadeVendaEmbalagem, p.UnidadeVenda })
                                     .Select(g => new Produtos()
                                     {
                                         Cod = g.Select(x => x.Cod).FirstOrDefault(),
                                         CodECommerceCategorias = g.Select(x => x.CodECommerceCategorias).FirstOrDefault(),
                                         Descricao = g.Key.Descricao,
                                         EstoqueDisponivel = g.Key.EstoqueDisponivel,
                                         Preco = g.Key.Preco,
                                         PrecoPromocao = g.Key.PrecoPromocao,
                                         QuantidadeProdutosEmbalagem = g.Key.QuantidadeProdutosEmbalagem,
                                         UnidadeVendaEmbalagem = g.Key.UnidadeVendaEmbalagem,
                                         UnidadeVenda = g.Key.UnidadeVenda
                                     }).ToList();


                foreach (Produtos prod in response2.Produtos)
                {
                    // Each merged product gets its parent categories looked up from its category
                    // code, with a null code passed as 0, and the result is paired with that
                    // product's Cod.
                    categoriasPai = RetornaCategoriasPai(db, objConfiguracoes.OrigemCategorias, prod.CodECommerceCategorias.GetValueOrDefault());

                    response2.ProdutosCategoriasPai.Add(new ProdutosCategoriasPai
                    {
                        CodProdutos = prod.Cod,
                        CodECommerceCategorias = categoriasPai
                    });

                }

                return Ok(response2);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Returns the images of one product for the given e-commerce configuration.
        /// </summary>
        [HttpGet, Route("ProdutosImagensPortalCliente")]
        public IHttpActionResult GetProdutosImagens_V1([FromUri] Int32 cod, [FromUri] Int32 codEcommerce)
        {
            DataBaseEntities db = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);

                db = new DataBaseEntities();

                // The product code is checked after the context is opened. Only zero is rejected
                // here.
                if (cod == 0)
                    return BadRequest("Nenhum produto informado para consultar dados.");

                TAB_ECommerce objConfiguracoes = new PesquisarECommerce(db).Pesquisar(codEcommerce);

                // The code of the loaded configuration is passed on, not the raw query-string
                // value.
                EcommerceProdutosImagens response = GetQueryProdutosImagens(db, cod, objConfiguracoes.Cod);

                return Ok(response);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

    }
}

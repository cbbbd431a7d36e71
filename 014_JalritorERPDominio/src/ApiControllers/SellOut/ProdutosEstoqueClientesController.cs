/*
 * Web API endpoints for client stock in the sell-out portal, sharing one route. GET turns a
 * comma-separated list of client codes into filters whose dates come from the general
 * configuration. It loads the stock follow-up rows, joins them to products and returns one summary
 * per product and client. POST maps the body to a stock record and saves it with
 * GravarProdutosEstoqueClientes. Both actions turn business-rule exceptions into 400 responses and
 * any other exception into a 500 response.
 */
using Jalritor.ERP.Dominio.ApiControllers.SellOut.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.SellOut.ProdutosEstoqueClientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.SellOut.ProdutosEstoqueClientes.Entidades;
using Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio.ModelSellOut;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.ApiControllers.SellOut
{
    /// <summary>
    /// With the "api" prefix, both actions answer at api/ProdutosEstoqueClientesSellOut, and only
    /// the HTTP verb tells them apart.
    /// </summary>
    [RoutePrefix("api")]
    public class ProdutosEstoqueClientesController : ApiController
    {
        [HttpGet]
        [Route("ProdutosEstoqueClientesSellOut")]
        public IHttpActionResult GetProdutosEstoqueClientesPortalCliente_V1([FromUri] string codigosClientes)
        {
            // This call sits outside the try, so any exception it throws skips the 400/500
            // handling below.
            new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);

            try
            {
                // "10,20" becomes [10, 20]. A null string, an empty string (which splits to [""])
                // or a non-numeric part such as "x" makes this throw, so the generic catch returns
                // 500.
                List<int> codClientes = codigosClientes.Split(',').Select(int.Parse).ToList();

                // The same context is given to the report class and used for the product join and
                // the balance lookups below.
                var db = new DataBaseEntities();

                //Parâmetros da consulta SellOut
                FiltrosAcompanhamentoEstoquesClientes filtros = new FiltrosAcompanhamentoEstoquesClientes
                {
                    CodClientes = codClientes,
                    DataInicial = db.ConfGeral.DataInicialAcompanhamentoEstoquePortalCliente,
                    DataFinal = db.ConfGeral.DataFinalAcompanhamentoEstoquePortalCliente,
                    DataInicialEstoqueCliente = db.ConfGeral.DataInicialAcompanhamentoEstoquePortalCliente,
                    DataFinalEstoqueCliente = db.ConfGeral.DataFinalAcompanhamentoEstoquePortalCliente
                };
                
                //Consulta base
                var query = new AcompanhamentoEstoquesClientes(new UpdatePanel(), db).CarregaDadosView(filtros);

                // This is an inner join, so stock rows with no matching product are dropped. The
                // rows are then grouped by product and client. Name, sale unit and product group
                // come from the first row in each group. Purchases, returns and sales are summed,
                // with nulls counted as 0. SaldoPedidos sums type "V" order quantities, and
                // SaldoVendasFuturas sums future-delivery quantities, for the same client and
                // product whose issue date falls in DataInicial..DataFinal, inclusive. The cast to
                // decimal? lets an empty match give null, which then becomes 0.
                var queryProdutos = query.Join(db.TAB_Produtos, est => est.CodProdutos, prod => prod.Cod, (est, prod) => new { est, prod });

                //Agrupação por cliente e produto
                var queryProdutosEstoqueClientesAgrupado = queryProdutos.GroupBy(x => new { x.est.CodProdutos, x.est.CodClientes }).Select(g => new ProdutosEstoqueClientes
                {
                    CodProdutos = g.Key.CodProdutos,
                    Produto = g.Select(x => x.est.Produto).FirstOrDefault(),
                    UnidadeVenda = g.Select(x => x.prod.UnidadeVenda).FirstOrDefault(),
                    CodProdutosGrupos = g.Select(x => x.est.CodProdutosGrupos ?? 0).FirstOrDefault(),
                    ProdutosGrupos = g.Select(x => x.est.ProdutosGrupos).FirstOrDefault(),
                    Compras = g.Sum(x => x.est.Compras ?? 0),
                    Devolucoes = g.Sum(x => x.est.Devolucoes ?? 0),
                    SaldoPedidos = 
                    (
                        db.VIEW_EstoqueDisponivelSaldoPedidos.Where(ped =>
                            ped.Tipo == "V" &&
                            ped.CodProdutos == g.Key.CodProdutos &&
                            ped.CodClientes == g.Key.CodClientes &&
                            (ped.DataEmissao >= filtros.DataInicial && ped.DataEmissao <= filtros.DataFinal)
                        )
                        .GroupBy(ped => new { ped.CodClientes, ped.CodProdutos })
                        .Select(gPed => (decimal?)gPed.Sum(x => x.Quantidade))
                        .FirstOrDefault() ?? 0
                    ),
                    SaldoVendasFuturas =
                    (
                        db.VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes.Where(ped =>
                            ped.CodProdutos == g.Key.CodProdutos && 
                            ped.CodClientes == g.Key.CodClientes &&
                            (ped.DataEmissao >= filtros.DataInicial && ped.DataEmissao <= filtros.DataFinal)
                        )
                        .GroupBy(ped => new { ped.CodClientes, ped.CodProdutos })
                        .Select(gSaldo => (decimal?)gSaldo.Sum(x => x.Quantidade))
                        .FirstOrDefault() ?? 0
                    ),
                    DataEstoqueInformado = g.Select(x => x.est.DataEstoque).FirstOrDefault(),
                    EstoqueInformado = g.Select(x => x.est.EstoqueInformado).FirstOrDefault(),
                    MinhasVendas = g.Sum(x => x.est.QuantidadeVendas ?? 0),
                });

                //Retorno em DTO
                var resultado = queryProdutosEstoqueClientesAgrupado.ToList();

                // The ToList call above runs the query, so a filter that matches nothing returns
                // 200 with an empty list.
                return Ok(resultado);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                // Only the message of the business-rule exception goes back to the caller.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                // Any other failure, including a parse error in the code list, ends up here.
                return InternalServerError(ex);
            }
        }

        [HttpPost]
        [Route("ProdutosEstoqueClientesSellOut")]
        public IHttpActionResult Post([FromBody] ProdutosEstoqueClientesPost produtosEstoqueClientes)
        {
            try
            {
                // Unlike GET, validation runs inside the try, so a business-rule exception it
                // throws becomes a 400 response.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);
                var dataBaseEntities = new DataBaseEntities();

                // The new record always has Cod 0 and no navigation entities. Only the client,
                // product and quantity come from the body.
                MV_ProdutosEstoqueClientes novoProdutosEstoqueClientes = MontaEntidade(produtosEstoqueClientes);
                novoProdutosEstoqueClientes.Edit = false;
                sellout_TAB_ProdutosEstoqueClientes produtosEstoqueClientesSalvo = new GravarProdutosEstoqueClientes(dataBaseEntities).Gravar(novoProdutosEstoqueClientes, true);

                // The response is always true and does not include the saved record.
                return Ok(true);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Builds a new stock record from the POST body. DataCriacao is set to the server's local
        /// time at the moment of the request.
        /// </summary>
        private MV_ProdutosEstoqueClientes MontaEntidade(ProdutosEstoqueClientesPost produtosEstoqueClientes)
        {
            MV_ProdutosEstoqueClientes mV_ProdutosEstoqueClientes = new MV_ProdutosEstoqueClientes
            {
                Cod = 0,
                CodClientes = produtosEstoqueClientes.CodClientes,
                TAB_Clientes = null,
                CodProdutos = produtosEstoqueClientes.CodProdutos,
                TAB_Produtos = null,
                DataCriacao = DateTime.Now,
                Quantidade = produtosEstoqueClientes.Quantidade,
                Edit = false
            };

            return mV_ProdutosEstoqueClientes;
        }
    }
}

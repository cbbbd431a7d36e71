/*
 * Serves mobile clients the sales orders of a recent date window and tells them which of their
 * locally held order codes are no longer on the server. Each endpoint first validates the request
 * as a mobile API call, then opens a DataBaseEntities context. Any exception is sent to the
 * portal, and the endpoint answers 400 for business-rule errors and 500 for anything else. The v2
 * and v3 reads both end in the DateTime overload of RetornaPedidos. It builds one LINQ to Entities
 * query over orders, customers, items and payments, narrows it by the user's seller permissions,
 * materializes it and then has AjustarValorFlex recompute flex values in memory.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Entidades;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.Util;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;
using System.Web;


namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public partial class PedidosMobileController : ApiController
    {
        /// <summary>
        /// Version 2 takes a single day count and gives the window no upper bound, so orders dated
        /// after today, if any, are also returned.
        /// </summary>
        [Route("v2/PedidosMobile")]
        public IHttpActionResult Get_V2([FromUri]int diasPermanencia = 0)
        {
            DataBaseEntities db = null;
            try
            {
                var validaRequisicaoAPI = new ValidaRequisicaoApi();
                validaRequisicaoAPI.Validar(this.Request, TipoAPI.Mobile);

                // Throwing rather than returning sends this case through the catch below, so it is
                // reported to the portal while db is still null.
                if (diasPermanencia <= 0)
                    throw new RegraDeNegocioException("Dias de permanência dos dados não informado ou inválido. Informe um valor válido, maior que zero.");

                db = new DataBaseEntities();
                // An order is returned if it was created or altered on or after today's midnight
                // minus diasPermanencia days.
                return Ok(RetornaPedidos(DateTime.Today.AddDays(-diasPermanencia), null, db, 0));
            }
            catch (RegraDeNegocioException ex)
            {
                // db is null here whenever the failure happens before the context is created, for
                // example in Validar or in the parameter check.
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.AppERP);
                return this.BadRequest(Entidades.ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.AppERP);
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Delegates with diaFim 0, so the window runs through the end of today. Both v3 actions
        /// share one route, and Web API picks between them by the query parameters present.
        /// </summary>
        [Route("v3/PedidosMobile")]
        public IHttpActionResult Get_V3([FromUri]int diasPermanencia = 0)
        {
            return Get_V3(diasPermanencia, 0);
        }

        /// <summary>
        /// diaInicio and diaFim count days back from today. For the window to match anything,
        /// diaFim must be smaller than diaInicio: with diaFim equal to diaInicio minus 1, or
        /// larger, the computed end is at or before the start.
        /// </summary>
        [Route("v3/PedidosMobile")]
        public IHttpActionResult Get_V3([FromUri]int diaInicio, int diaFim)
        {
            DataBaseEntities db = null;
            try
            {
                var validaRequisicaoAPI = new ValidaRequisicaoApi();
                validaRequisicaoAPI.Validar(this.Request, TipoAPI.Mobile);

                // Unlike v2, an invalid value is answered with a plain-text BadRequest and is not
                // reported to the portal. diaFim 0 is accepted and means "up to today".
                if (diaInicio <= 0 || diaFim < 0)
                    return this.BadRequest(string.Format("Dias de permanência dos dados não informado ou inválido ({0}). Informe um valor válido, maior que zero.", diaInicio));

                db = new DataBaseEntities();
                var pedidos = RetornaPedidos(diaInicio, diaFim, db, 0);

                return Ok(pedidos);
            }
            catch (RegraDeNegocioException ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.AppERP);
                return this.BadRequest(Entidades.ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.AppERP);
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Receives order codes held by the mobile app and answers with those that have no row in
        /// TAB_Pedidos. The app can then treat them as deleted on the server.
        /// </summary>
        [Route("PedidosExcluidosMobile")]
        public IHttpActionResult PostPedidosExcluidos([FromBody] List<int> codPedidosMobile)
        {
            DataBaseEntities db = null;
            try
            {
                var validaRequisicaoAPI = new ValidaRequisicaoApi();
                validaRequisicaoAPI.Validar(this.Request, TipoAPI.Mobile);

                db = new DataBaseEntities();
                // The list is translated into an IN filter, so only the codes that exist come back
                // from the database.
                var codPedidos = db.TAB_Pedidos.Where(p => codPedidosMobile.Contains(p.Cod)).Select(p => p.Cod).ToList();
                // Except has set semantics: a code sent twice is returned once. For an input of
                // [5, 8, 8] with only 5 present, the result is [8]. An empty input gives an empty
                // list.
                var codPedidosRetorno = codPedidosMobile.Except(codPedidos).ToList();
                return Ok(codPedidosRetorno);
            }
            catch (RegraDeNegocioException ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.AppERP);
                return BadRequest(Entidades.ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Aplicativo.AppERP);
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Only orders whose operation nature has AtualizaFlex equal to 1 get a new ValorFlex. The
        /// other orders, and those with no nature code, keep whatever ValorFlex they already carry.
        /// </summary>
        private void AjustarValorFlex(DataBaseEntities db, List<ApiControllers.Entidades.Pedido> pedidos)
        {
            // All operation natures are loaded once and looked up in memory, rather than queried
            // once per order.
            var listNatureza = db.TAB_NaturezaOperacao.AsNoTracking().ToList();
            TAB_NaturezaOperacao natOp = null;
            foreach (var pedido in pedidos.Where(x => x.CodNaturezaOperacao > 0))
            {
                natOp = listNatureza.FirstOrDefault(x => pedido.CodNaturezaOperacao == x.Cod);

                // A nature code that matches no row counts the same as AtualizaFlex not being set.
                if (natOp is null ? false : natOp.AtualizaFlex == 1)
                {
                    decimal valorBase = pedido.Itens.Sum(x => x.ValorTotal);
                    // Setting the base to 1 keeps the per-item discount share from dividing by
                    // zero when every item total is 0.
                    if (valorBase == 0) valorBase = 1;
                    decimal valorFlex = 0;

                    foreach (var item in pedido.Itens)
                    {
                        // A zero quantity is treated as 1 only to avoid division by zero. That
                        // line still adds nothing, because linhaFlex is multiplied by the real
                        // quantity.
                        item.ValorUnitarioComDesconto = item.ValorTotal / (decimal)(item.Quantidade == 0 ? 1 : item.Quantidade);
                        // The ?? binds after the multiplication, so a null order Desconto gives 0.
                        // The share uses the item's ValorUnidade against the sum of item totals.
                        item.Descontos = pedido.Desconto * (item.ValorUnidade / valorBase) ?? 0.00m;
                        item.DescontoPercentual = (item.ValorTotal / (decimal)(item.Quantidade == 0 ? 1 : item.Quantidade)) * pedido.DescontoPercentual / 100;

                        // Example: ValorTotal 90, Quantidade 2, PrecoTabelaFlex 50, no order
                        // discount and DescontoPercentual 0 give a unit price of 45 and a line of
                        // (50 - 45 + 0 + 0) * 2 = 10.
                        var linhaFlex = ((item.PrecoTabelaFlex - item.ValorUnitarioComDesconto + item.Descontos + item.DescontoPercentual) * (decimal)item.Quantidade);
                        // For orders with status 2, every line counts, including negative ones.
                        // For any other status, only lines above zero are added.
                        if (pedido.CodPedidosStatus == 2 || linhaFlex > 0)
                            valorFlex += linhaFlex;
                    }
                    // The sum is stored negated, so the example line of 10 yields a ValorFlex of
                    // -10.
                    valorFlex *= -1;
                    pedido.ValorFlex = valorFlex;
                }
            }
        }

        /// <summary>
        /// The orders of the window from diaInicio days ago to the end of the day diaFim days ago
        /// (0: today), as version 2 reads them by days of permanence: the user's sellers only, with
        /// their items, payments and flex value; codPedido above 0 keeps that order alone.
        /// </summary>
        private List<ApiControllers.Entidades.Pedido> RetornaPedidos(int diaInicio, int diaFim, DataBaseEntities db, int codPedido)
        {
            // Example: diaInicio 7 and diaFim 2 give a start at midnight seven days ago and an
            // exclusive end at midnight one day ago, which covers through the end of two days ago.
            // diaFim 0 puts the end at tomorrow's midnight.
            return RetornaPedidos(DateTime.Today.AddDays(-diaInicio), DateTime.Today.AddDays(-diaFim + 1), db, codPedido);
        }

        /// <summary>
        /// The orders created or altered from inicio on (before fim when it is given), with their
        /// items, payments and flex value, of the user's sellers only; codPedido above 0 keeps
        /// that order alone.
        /// </summary>
        private List<ApiControllers.Entidades.Pedido> RetornaPedidos(DateTime inicio, DateTime? fim, DataBaseEntities db, int codPedido)
        {
            // The permission is read before the query is built, because its mode decides which
            // seller filter is appended below.
            var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);
            var minData = DateTime.MinValue;

            // Only customers flagged as Cliente are included.
            var pedidos = (from p in db.TAB_Pedidos
                           join c in db.TAB_Clientes on p.CodClientes equals c.Cod
                           where c.Cliente == true &&
                                ((p.Data >= inicio && (fim == null || p.Data < fim)) ||
                                (p.DataAlteracao >= inicio && (fim == null || p.DataAlteracao < fim))) &&
                                (codPedido == 0 || p.Cod == codPedido)
                           select new ApiControllers.Entidades.Pedido
                           {
                               // Nullable columns are mapped to 0, and null dates to
                               // DateTime.MinValue, so the API entities always carry values.
                               // ValorDesconto comes from the Desconto column and Desconto from
                               // the Descontos column.
                               Cod = p.Cod,
                               CodBancos = p.CodBancos ?? 0,
                               CodClientes = p.CodClientes ?? 0,
                               CodClientesVisitas = p.CodClientesVisitas ?? 0,
                               CodCondicoes = p.CodCondicoes ?? 0,
                               CodEmpresas = p.CodEmpresas ?? 0,
                               CodFormaPagamento = p.FormasPagamento ?? 0,
                               CodFuncionarios = p.CodFuncionarios ?? 0,
                               CodNaturezaOperacao = p.CodNaturezaOperacao ?? 0,
                               CodPedidosStatus = p.Status ?? 0,
                               CodTransportador = p.CodTransportador ?? 0,
                               Data = p.Data ?? minData,
                               Itens = (from i in db.TAB_PedidosItens
                                        where i.CodPedidos == p.Cod
                                        select new ApiControllers.Entidades.PedidoItem
                                        {
                                            // Quantidade is cast without a null fallback, unlike
                                            // the other item columns.
                                            Cod = i.Cod,
                                            CodPedidos = i.CodPedidos ?? 0,
                                            CodProdutos = i.CodProdutos ?? 0,
                                            CodProdutosPrecosTipos = i.CodProdutosPrecosTipos ?? 0,
                                            Quantidade = (double)i.Quantidade,
                                            ValorUnidade = i.ValorUnidade ?? 0,
                                            ValorTabela = i.PrecoTabela ?? 0,
                                            ValorTotal = i.ValorTotal ?? 0,
                                            PercentualDesconto = (i.PercentualDesconto ?? 0),
                                            DescontoUnitario = (i.ValorDescontoUnitario ?? 0),
                                            CodCultura = i.CodCulturas ?? 0,
                                            CodReceitaDiagnostico = i.CodReceitaDiagnosticos ?? 0,
                                            PrecoTabelaFlex = i.PrecoTabelaFlex ?? 0
                                        }),
                               Pagamentos = (from pag in db.TAB_PedidosFormasPagamento
                                             where pag.CodPedidos == p.Cod
                                             select new Pagamento
                                             {
                                                 // CodMobile is always 0 here, since these payments
                                                 // come from the server.
                                                 BoletoCarteira = pag.BoletoCarteira,
                                                 BoletoEmissor = pag.BoletoEmissor,
                                                 BoletoJuros = pag.BoletoJuros,
                                                 BoletoMulta = pag.BoletoMulta,
                                                 BoletoProtesto = pag.BoletoProtesto,
                                                 BoletoRegistro = pag.BoletoRegistro,
                                                 BoletoTaxa = pag.BoletoTaxa,
                                                 ChequeBanco = pag.ChequeBanco,
                                                 ChequeNumero = pag.ChequeNumero,
                                                 ChequeTitular = pag.ChequeTitular,
                                                 Cod = pag.cod,
                                                 CodBanco = pag.codBancos ?? 0,
                                                 CodMobile = 0,
                                                 CodPedido = pag.CodPedidos ?? 0,
                                                 CodUsuario = pag.CodUsuarios ?? 0,
                                                 Data = pag.Data ?? minData,
                                                 Tipo = (int)(pag.Tipo ?? 0),
                                                 TipoCheque = pag.TipoCheque ?? 0,
                                                 Valor = pag.valor ?? 0,
                                             }),
                               ValorDesconto = p.Desconto ?? 0,
                               ValorFrete = p.ValorFrete ?? 0,
                               Observacoes = p.Observacoes,
                               DescontoPercentual = p.DescontoPercentual ?? 0,
                               Desconto = (decimal?)(p.Descontos ?? 0),
                               Numero = p.Numero ?? 0,
                               Vencimento = p.Vencimento
                           });

            // When only enabled employees are visible, an order passes if its seller is in the
            // list or its customer is linked to any listed employee in TAB_ClientesFuncionarios.
            // BloquearFuncionarios requires both to be false. Any other mode adds no filter. These
            // conditions compose into the same database query.
            if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                pedidos = pedidos.Where(p => permissaoFuncionarios.QueryFuncionarios.Contains(p.CodFuncionarios) ||
                        (from f in db.TAB_ClientesFuncionarios where permissaoFuncionarios.QueryFuncionarios.Contains(f.CodFuncionarios ?? 0) && f.CodClientes == p.CodClientes select f.Cod).Any());
            else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                pedidos = pedidos.Where(p => !permissaoFuncionarios.QueryFuncionarios.Contains(p.CodFuncionarios) &&
                        !(from f in db.TAB_ClientesFuncionarios where permissaoFuncionarios.QueryFuncionarios.Contains(f.CodFuncionarios ?? 0) && f.CodClientes == p.CodClientes select f.Cod).Any());

            // The query runs only here. Everything above, including the permission filter, is
            // translated to SQL at this point.
            var pedidosLista = pedidos.AsNoTracking().ToList();
            // The flex adjustment runs on the materialized objects, after the query, and changes
            // them in place before they are returned.
            AjustarValorFlex(db, pedidosLista);

            return pedidosLista;
        }
    }
}

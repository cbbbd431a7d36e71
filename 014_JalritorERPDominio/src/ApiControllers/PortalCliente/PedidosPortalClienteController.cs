/*
 * Serves customer-portal read endpoints for orders, order items and item lots. Each action
 * validates the request as TipoAPI.PortalCliente, opens a DataBaseEntities context and takes a
 * base query from GetPedidos, GetPedidosItens or GetPedidosItensLotes. The order and item actions
 * narrow that query with an AND-chained LinqKit predicate built from optional parameters, then
 * return the list with 200. Caught RegraDeNegocioException becomes 400 with its message, and any
 * other caught exception becomes 500. V1 routes match an exact launch date, while V2 routes take
 * an inclusive date range.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    [RoutePrefix("api")]
    public partial class PedidosPortalClienteController : ApiController
    {
        /// <summary>
        /// Returns orders for the listed customers and e-commerce code. An order code, order number
        /// and exact launch date can narrow the result, and every filter supplied must match.
        /// </summary>
        [HttpGet]
        [Route("PedidosPortalCliente")]
        public IHttpActionResult GetPedidosPortalCliente_V1([FromUri] string codigosClientes, [FromUri] int codPedido, [FromUri] string dataLancamento, [FromUri] string numeroPedido, [FromUri] int codEcommerce)
        {
            // This runs before the try, as does the parsing below, so an exception from either is
            // not mapped to the BadRequest or InternalServerError results further down.
            new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);

            // Turns a comma-separated list into ints, so "12,34" gives [12, 34]. A non-numeric or
            // blank entry such as "12,,34" makes int.Parse throw FormatException, and a null
            // string throws on Split.
            var codigosClientesAux = Array.ConvertAll(codigosClientes.Split(','), int.Parse).ToList();

            try
            {
                var banco = new DataBaseEntities();
                var query = GetPedidos(banco, codEcommerce, codigosClientesAux);

                // Starts from an always-true predicate so each optional filter can be ANDed onto
                // it. With no filters, every row of the base query is kept.
                var expression = LinqKit.PredicateBuilder.True<Entidades.Pedidos>();

                // A zero or negative code means no order-code filter.
                if (codPedido > 0)
                    expression = expression.And(x => x.CodPedido == codPedido);

                if (!String.IsNullOrEmpty(numeroPedido))
                    expression = expression.And(x => x.NumeroPedido.Equals(numeroPedido));

                if (!String.IsNullOrEmpty(dataLancamento))
                {
                    // Parsed into a local first, so the lambda captures the already parsed value.
                    var data = dataLancamento.Date();
                    expression = expression.And(x => x.DataLancamento == data);
                }

                // AsExpandable lets LinqKit expand the combined predicate into something the
                // Entity Framework provider can translate. ToList then runs the query, and an
                // empty result still returns 200 with an empty list.
                query = query.AsExpandable().Where(expression);
                return Ok(query.ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                // A business-rule failure becomes 400, with the exception message as the body.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }


        [HttpGet]
        [Route("PedidosItensPortalCliente")]
        public IHttpActionResult GetPedidosItensPortalCliente_V1([FromUri] string codigosClientes, [FromUri] int codPedido, [FromUri] string dataLancamento, [FromUri] string numeroPedido, [FromUri] bool somentePendentes, [FromUri] int codEcommerce)
        {
            try
            {
                // Unlike the order endpoints, validation and parsing sit inside the try here, so
                // their errors map to 400 or 500 like query errors do.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);
                var codigosClientesAux = Array.ConvertAll(codigosClientes.Split(','), int.Parse).ToList();
                var banco = new DataBaseEntities();
                var query = GetPedidosItens(banco, codEcommerce, codigosClientesAux);

                var expression = LinqKit.PredicateBuilder.True<Entidades.PedidosItens>();

                // Pending items are those whose Saldo is above zero. When somentePendentes is
                // false, items with any balance are returned.
                if (somentePendentes)
                    expression = expression.And(x => x.Saldo > 0);

                if (codPedido > 0)
                    expression = expression.And(x => x.CodPedido == codPedido);

                if (!String.IsNullOrEmpty(numeroPedido))
                    expression = expression.And(x => x.NumeroPedido.Equals(numeroPedido));

                if (!String.IsNullOrEmpty(dataLancamento))
                {
                    var data = dataLancamento.Date();
                    expression = expression.And(x => x.DataLancamento == data);
                }

                query = query.AsExpandable().Where(expression);
                return Ok(query.ToList());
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

        [HttpGet]
        [Route("V2/PedidosPortalCliente")]
        public IHttpActionResult GetPedidosPortalCliente_V2([FromUri] string codigosClientes, [FromUri] int codPedido, [FromUri] string dataInicial,
          [FromUri] string dataFim, [FromUri] string numeroPedido, [FromUri] int codEcommerce)
        {
            new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);

            var codigosClientesAux = Array.ConvertAll(codigosClientes.Split(','), int.Parse).ToList();

            try
            {
                var banco = new DataBaseEntities();
                var query = GetPedidos(banco, codEcommerce, codigosClientesAux);

                var expression = LinqKit.PredicateBuilder.True<Entidades.Pedidos>();

                if (codPedido > 0)
                    expression = expression.And(x => x.CodPedido == codPedido);

                if (!String.IsNullOrEmpty(numeroPedido))
                    expression = expression.And(x => x.NumeroPedido.Equals(numeroPedido));

                if (!String.IsNullOrEmpty(dataInicial))
                {
                    var data = dataInicial.Date();
                    // The bounds are inclusive and independent. dataInicial alone gives launches
                    // on or after that date, and when dataInicial equals dataFim only that date
                    // matches.
                    expression = expression.And(x => x.DataLancamento >= data);
                }

                if (!String.IsNullOrEmpty(dataFim))
                {
                    var data = dataFim.Date();
                    expression = expression.And(x => x.DataLancamento <= data);
                }

                query = query.AsExpandable().Where(expression);
                return Ok(query.ToList());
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
        /// Item counterpart of the V2 order range query, keeping the same pending-balance filter as
        /// the V1 item endpoint.
        /// </summary>
        [HttpGet]
        [Route("V2/PedidosItensPortalCliente")]
        public IHttpActionResult GetPedidosItensPortalCliente_V2([FromUri] string codigosClientes, [FromUri] int codPedido, [FromUri] string dataInicial,
          [FromUri] string dataFim, [FromUri] string numeroPedido, [FromUri] bool somentePendentes, [FromUri] int codEcommerce)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);
                var codigosClientesAux = Array.ConvertAll(codigosClientes.Split(','), int.Parse).ToList();
                var banco = new DataBaseEntities();
                var query = GetPedidosItens(banco, codEcommerce, codigosClientesAux);

                var expression = LinqKit.PredicateBuilder.True<Entidades.PedidosItens>();

                if (somentePendentes)
                    expression = expression.And(x => x.Saldo > 0);

                if (codPedido > 0)
                    expression = expression.And(x => x.CodPedido == codPedido);

                if (!String.IsNullOrEmpty(numeroPedido))
                    expression = expression.And(x => x.NumeroPedido.Equals(numeroPedido));

                if (!String.IsNullOrEmpty(dataInicial))
                {
                    var data = dataInicial.Date();
                    expression = expression.And(x => x.DataLancamento >= data);
                }

                if (!String.IsNullOrEmpty(dataFim))
                {
                    var data = dataFim.Date();
                    expression = expression.And(x => x.DataLancamento <= data);
                }

                query = query.AsExpandable().Where(expression);
                return Ok(query.ToList());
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

        [HttpGet]
        [Route("PedidosItensLotesPortalCliente")]
        public IHttpActionResult GetPedidosItensLotesPortalCliente([FromUri] int CodPedido, [FromUri] int CodEcommerce, [FromUri] int CodProduto, [FromUri] int? CodPrevendaItem)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);
                var banco = new DataBaseEntities();
                var query = GetPedidosItensLotes(banco, CodEcommerce, CodPedido, CodProduto, CodPrevendaItem);
                // Count() runs its own database query, and ToList later runs a second one. An
                // empty result gets 400 "Nenhum dado encontrado." rather than the empty 200 list
                // the other endpoints return.
                if (query.Count() == 0)
                    return BadRequest("Nenhum dado encontrado.");

                // No predicate is added here. AsExpandable only wraps the query before it is
                // materialized.
                query = query.AsExpandable();

                return Ok(query.ToList());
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
        /// Private row shape holding a decimal net quantity keyed by product, order and order item
        /// number.
        /// </summary>
        private class PedidosItensEntregue
        {
            public decimal QuantidadeLiquida { get; set; }
            public int CodProdutos { get; set; }
            public int CodPedidos { get; set; }
            public int ItemPedido { get; set; }
        }

        /// <summary>
        /// Like PedidosItensEntregue, but keyed by a return item code instead of order and item.
        /// </summary>
        private class PedidosItensDevolucao
        {
            public decimal QuantidadeLiquida { get; set; }
            public int CodProdutos { get; set; }
            public int CodPedidosItensDevolucao { get; set; }
        }
    }
}

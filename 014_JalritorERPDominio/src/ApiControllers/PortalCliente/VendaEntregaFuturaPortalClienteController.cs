/*
 * Web API endpoint returning future-delivery sale items for clients. The GET action validates the
 * call as a client portal request and parses the client codes. It then runs the query from
 * GetVendaEntregaFutura on a new database context and returns the list. Business-rule exceptions
 * become 400 and others 500. GetQuantidadeDevolucaoFutura separately totals movement quantities
 * per note item and type.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    [RoutePrefix("api")]
    public partial class VendaEntregaFuturaPortalClienteController : ApiController
    {
        /// <summary>
        /// Retorna os itens de venda e entrega futura de um cliente.
        /// </summary>
        /// <param name="codigosClientes">Códigos dos clientes, separados por vírgula, em que os itens serão retornados.</param>
        /// <param name="vendaEntregaFuturaDetalhes">Se true, as informações detalhadas de cada pedido serão retornadas.</param>
        /// <param name="codEcommerce">Código do e-commerfce</param>
        [HttpGet]
        [Route("VendaEntregaFuturaPortalCliente")]
        public IHttpActionResult GetVendaEntregaFuturaPortalCliente_V1([FromUri]string codigosClientes, [FromUri]bool vendaEntregaFuturaDetalhes = false, [FromUri]int codEcommerce = 0)
        {
            // Runs before the try block, so anything it throws skips the handlers below.
            new ValidaRequisicaoApi().Validar(Request, TipoAPI.PortalCliente);
            
            // "12,15" gives [12, 15]. An empty part or a non-number throws here, outside the try,
            // so it does not become a 400.
            List<int> codigosClientesList = Array.ConvertAll(codigosClientes.Split(','), int.Parse).ToList();

            try
            {
                DataBaseEntities db = new DataBaseEntities();

                // The query is deferred until ToList, so database errors surface inside the try.
                IQueryable<VendaEntregaFuturaPedidosItens> vendasEntregaFuturaPedidosItens = GetVendaEntregaFutura(db, codigosClientesList, vendaEntregaFuturaDetalhes, codEcommerce);

                return Ok(vendasEntregaFuturaPedidosItens.ToList());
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
        /// Returns an unexecuted query that joins movements to future sale records with Situacao
        /// "N" and groups them by movement type and note item.
        /// </summary>
        private IQueryable<QuantidadeDevolucaoFutura> GetQuantidadeDevolucaoFutura(DataBaseEntities db)
        {
            return from vfMov in db.TAB_ProdutosVendaCompraFuturaMovimentacao
                   from x in db.TAB_ProdutosVendaCompraFutura
                   where x.Cod == vfMov.CodProdutosVendaCompraFutura && x.Situacao == "N"
                   group vfMov by new { vfMov.Tipo, x.CodNotasItens } into g                   
                   select new QuantidadeDevolucaoFutura
                   {
                       // Null keys and quantities map to 0. For example, quantities 2.5, null and
                       // 1 sum to 3.5, and movements with no note item share key 0.
                       CodNotasItens = g.Key.CodNotasItens ?? 0,
                       Tipo = g.Key.Tipo ?? 0,
                       Quantidade = g.Sum(x => x.Quantidade ?? 0.0000m)
                   };
        }

        private class QuantidadeDevolucaoFutura
        {
            public int CodNotasItens { get; set; }
            public byte Tipo { get; set; }
            public decimal Quantidade { get; set; }
        }
    }
}

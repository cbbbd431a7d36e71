// The customer portal's future-delivery query: each open future sale (Tipo 1, Situacao "N") of the
// customers, sold net of returns, delivered net of delivery returns.
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    public partial class VendaEntregaFuturaPortalClienteController : ApiController
    {
        /// <summary>
        /// With details, one row per note item; without, one row per customer and product, the
        /// quantities summed. When the store's portal has companies linked, only their notes.
        /// </summary>
        private IQueryable<VendaEntregaFuturaPedidosItens> GetVendaEntregaFutura(DataBaseEntities db, List<int> codigosClientes, bool vendaEntregaFuturaDetalhes, int codEcommerce)
        {
            // An empty list lifts the company restriction, because the condition below accepts any
            // company when Count is 0. The list is materialized so Contains becomes an IN list.
            List<int> codEmpresas = db.TAB_ECommerceEmpresasEstoquePortal.Where(x => x.CodECommerce == codEcommerce).Select(x => x.CodEmpresas).ToList();

            // Inner joins drop any future-sale row whose note, item, company, customer or product
            // is missing. Null quantities count as 0. Example: sold 10, returned 2, delivered 5,
            // delivery returned 1 gives Quantidade 8, Entregue 4, Saldo 4.
            var itens = from vf in db.TAB_ProdutosVendaCompraFutura
                        join nt in db.TAB_Notas on vf.CodNotas equals nt.Cod
                        join ntIt in db.TAB_NotasItens on vf.CodNotasItens equals ntIt.Cod
                        join emp in db.TAB_Empresas on nt.CodEmpresas equals emp.Cod
                        join cli in db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        join prod in db.TAB_Produtos on vf.CodProdutos equals prod.Cod
                        where vf.Tipo == 1 && vf.Situacao == "N" && codigosClientes.Contains(nt.CodClientes)
                           && (codEmpresas.Count == 0 || codEmpresas.Contains(nt.CodEmpresas))
                        select new VendaEntregaFuturaPedidosItens
                        {
                            Empresa = emp.AbreviaturaEmpresa,
                            CodCliente = cli.Cod,
                            Cliente = cli.Descricao,
                            CodNota = nt.Cod,
                            DataLancamento = nt.DataEmissao,
                            NumeroNota = nt.NumeroNota.ToString(),
                            NomeProduto = prod.Descricao,
                            Observacao = ntIt.ObservacoesNF,
                            Quantidade = (vf.QuantidadeFutura ?? 0) - (vf.DevolucaoFutura ?? 0),
                            Entregue = (vf.RemessaFutura ?? 0) - (vf.DevolucaoRemessaFutura ?? 0),
                            Saldo = ((vf.QuantidadeFutura ?? 0) - (vf.DevolucaoFutura ?? 0)) - ((vf.RemessaFutura ?? 0) - (vf.DevolucaoRemessaFutura ?? 0)),
                            ValorUnitario = ntIt.ValorUnitario ?? 0,
                            ValorTotal = ntIt.ValorTotal ?? 0
                        };

            // Detail mode returns one row per future-sale row, unaggregated.
            if (vendaEntregaFuturaDetalhes)
                return itens;

            // The grouped rows leave the company, note, dates, observation and unit value at their
            // defaults. Only the quantities and ValorTotal, the sum of the note item totals, are
            // filled.
            return from item in itens
                   group item by new { item.CodCliente, item.Cliente, item.NomeProduto } into g
                   select new VendaEntregaFuturaPedidosItens
                   {
                       CodCliente = g.Key.CodCliente,
                       Cliente = g.Key.Cliente,
                       NomeProduto = g.Key.NomeProduto,
                       Quantidade = g.Sum(x => x.Quantidade),
                       Entregue = g.Sum(x => x.Entregue),
                       Saldo = g.Sum(x => x.Saldo),
                       ValorTotal = g.Sum(x => x.ValorTotal)
                   };
        }
    }
}

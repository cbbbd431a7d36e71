// The customer portal's order queries: the documents of the given customers, of the kind the portal's
// store records its orders as (sales orders or pre-sales), with each item's delivered quantity and
// balance.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    public partial class PedidosPortalClienteController : ApiController
    {
        /// <summary>
        /// True when the portal's store records its orders as pre-sales rather than sales orders.
        /// </summary>
        private static bool DocumentoPreVenda(DataBaseEntities db, int codEcommerce)
        {
            // The store is looked up by its code on every call, and each query builder below calls
            // this once, so the choice of branch is made in memory before any query is built; any
            // IntegraCom value other than PreVenda selects the sales order tables.
            return new PesquisarECommerce(db).Pesquisar(codEcommerce).IntegraCom == IntegraCom.PreVenda;
        }

        /// <summary>
        /// Returns an unexecuted query of document headers in one shape for both kinds, so callers
        /// need not know which table served them. Contains on the customer list becomes an IN list,
        /// so an empty list yields no rows. The inner joins drop any document whose company or
        /// customer row is missing.
        /// </summary>
        private IQueryable<Entidades.Pedidos> GetPedidos(DataBaseEntities db, int codEcommerce, List<int> codigosClientes)
        {
            if (DocumentoPreVenda(db, codEcommerce))
                return from pv in db.TAB_PreVenda
                       join emp in db.TAB_Empresas on pv.CodEmpresas equals emp.Cod
                       join cli in db.TAB_Clientes on pv.CodClientes equals cli.Cod
                       where codigosClientes.Contains(cli.Cod)
                       select new Entidades.Pedidos
                       {
                           // NumeroDAV serves as the order number here. The status text comes from
                           // a subquery and is null when no status row matches. A null date
                           // becomes DateTime.MinValue and a null total becomes 0. HoraLancamento
                           // is not set for pre-sales, so it keeps its default.
                           Empresa = emp.AbreviaturaEmpresa,
                           CodCliente = cli.Cod,
                           Cliente = cli.Descricao,
                           CodPedido = pv.Cod,
                           NumeroPedido = pv.NumeroDAV.ToString(),
                           StatusDescricao = db.TAB_PreVendaConfiguradorStatus.Where(s => s.Cod == pv.Status).Select(s => s.Descricao).FirstOrDefault(),
                           ValorTotal = pv.TotalVenda ?? 0,
                           DataLancamento = pv.Data ?? DateTime.MinValue,
                           Observacao = pv.Observacoes
                       };

            // Only sales orders ("V") belong to the customer's side.
            return from ped in db.TAB_Pedidos
                   join emp in db.TAB_Empresas on ped.CodEmpresas equals emp.Cod
                   join cli in db.TAB_Clientes on ped.CodClientes equals cli.Cod
                   where codigosClientes.Contains(cli.Cod) && ped.Tipo == "V"
                   select new Entidades.Pedidos
                   {
                       // The net value ValorLiquido is the order total, and the issue time is
                       // carried in HoraLancamento.
                       Empresa = emp.AbreviaturaEmpresa,
                       CodCliente = cli.Cod,
                       Cliente = cli.Descricao,
                       CodPedido = ped.Cod,
                       NumeroPedido = ped.Numero.ToString(),
                       StatusDescricao = db.TAB_PedidosStatus.Where(s => s.Cod == ped.Status).Select(s => s.Descricao).FirstOrDefault(),
                       ValorTotal = ped.ValorLiquido ?? 0,
                       DataLancamento = ped.Data ?? DateTime.MinValue,
                       HoraLancamento = ped.HoraEmissao,
                       Observacao = ped.Observacoes
                   };
        }

        /// <summary>
        /// An order item's delivered quantity and balance come from the order item balance view; a
        /// pre-sale item is delivered as a whole once its pre-sale is finished (status 1, the status the
        /// e-commerce order update treats as finished).
        /// </summary>
        private IQueryable<PedidosItens> GetPedidosItens(DataBaseEntities db, int codEcommerce, List<int> codigosClientes)
        {
            // The customer filter reads a null customer as 0, so a pre-sale without a customer is
            // matched only when 0 is in the list. With the let step, an item of quantity 5 on a
            // pre-sale with status 1 gives Entregue 5 and Saldo 0; any other status gives Entregue
            // 0 and Saldo 5.
            if (DocumentoPreVenda(db, codEcommerce))
                return from it in db.TAB_PreVendaItens
                       join pv in db.TAB_PreVenda on it.CodPreVenda equals pv.Cod
                       join emp in db.TAB_Empresas on pv.CodEmpresas equals emp.Cod
                       join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                       where codigosClientes.Contains(pv.CodClientes ?? 0)
                       let entregue = pv.Status == 1 ? (it.Quantidade ?? 0) : 0
                       select new PedidosItens
                       {
                           // CodPrevendaItem is filled only in this branch. It is the value
                           // GetPedidosItensLotes accepts to narrow the lots to a single pre-sale
                           // item.
                           CodPedido = pv.Cod,
                           DataLancamento = pv.Data ?? DateTime.MinValue,
                           Empresa = emp.AbreviaturaEmpresa,
                           NomeProduto = prod.Descricao,
                           NumeroPedido = pv.NumeroDAV.ToString(),
                           Quantidade = it.Quantidade ?? 0,
                           Entregue = entregue,
                           Saldo = (it.Quantidade ?? 0) - entregue,
                           StatusDescricao = db.TAB_PreVendaConfiguradorStatus.Where(s => s.Cod == pv.Status).Select(s => s.Descricao).FirstOrDefault(),
                           ValorUnitario = it.Preco ?? 0,
                           ValorTotal = it.Total ?? 0,
                           ControlaGrade = (byte)(prod.ControlarGrade ?? 0),
                           CodProduto = prod.Cod,
                           CodPrevendaItem = it.Cod
                       };

            // The balance view is left-joined through DefaultIfEmpty, so items without a view row
            // are kept. For those items the item's own delivered quantity is used: quantity 10
            // with 4 delivered gives Entregue 4 and Saldo 6. Only sales orders are included, as in
            // GetPedidos.
            return from it in db.TAB_PedidosItens
                   join ped in db.TAB_Pedidos on it.CodPedidos equals ped.Cod
                   join emp in db.TAB_Empresas on ped.CodEmpresas equals emp.Cod
                   join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                   where codigosClientes.Contains(ped.CodClientes ?? 0) && ped.Tipo == "V"
                   from saldo in db.VIEW_PedidoItemSaldo.Where(s => s.Cod == it.Cod).DefaultIfEmpty()
                   select new PedidosItens
                   {
                       // A null ControlarGrade becomes 0 before the cast to byte. CodPrevendaItem
                       // stays unset for order items.
                       CodPedido = ped.Cod,
                       DataLancamento = ped.Data ?? DateTime.MinValue,
                       Empresa = emp.AbreviaturaEmpresa,
                       NomeProduto = prod.Descricao,
                       NumeroPedido = ped.Numero.ToString(),
                       Quantidade = it.Quantidade ?? 0,
                       Entregue = saldo == null ? (it.QuantidadeEntregue ?? 0) : saldo.QuantidadeEntregue,
                       Saldo = saldo == null ? (it.Quantidade ?? 0) - (it.QuantidadeEntregue ?? 0) : saldo.Saldo,
                       StatusDescricao = db.TAB_PedidosStatus.Where(s => s.Cod == ped.Status).Select(s => s.Descricao).FirstOrDefault(),
                       ValorUnitario = it.ValorUnidade ?? 0,
                       ValorTotal = it.ValorTotal ?? 0,
                       ControlaGrade = (byte)(prod.ControlarGrade ?? 0),
                       CodProduto = prod.Cod
                   };
        }

        /// <summary>
        /// The lots of a product on a document; for a pre-sale, of the given pre-sale item when one
        /// is named.
        /// </summary>
        private IQueryable<PedidosItensLotes> GetPedidosItensLotes(DataBaseEntities db, int codEcommerce, int codPedido, int codProduto, int? codPrevendaItem)
        {
            // Lots are found by document code and product code. A null codPrevendaItem keeps the
            // lots of every item of that product on the pre-sale. When a product appears on two
            // items, the lots of both come back unless one item is named.
            if (DocumentoPreVenda(db, codEcommerce))
                return from lote in db.TAB_PreVendaItensLote
                       join it in db.TAB_PreVendaItens on lote.CodPreVendaItens equals it.Cod
                       join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                       where it.CodPreVenda == codPedido && it.CodProdutos == codProduto
                          && (codPrevendaItem == null || it.Cod == codPrevendaItem)
                       select new PedidosItensLotes { Lote = lote.Lote, Produto = prod.Descricao, Quantidade = lote.Quantidade };

            // The order branch matches on order and product only, and codPrevendaItem has no
            // effect here.
            return from lote in db.TAB_PedidosItensLote
                   join it in db.TAB_PedidosItens on lote.CodPedidosItens equals it.Cod
                   join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                   where it.CodPedidos == codPedido && it.CodProdutos == codProduto
                   select new PedidosItensLotes { Lote = lote.Lote, Produto = prod.Descricao, Quantidade = lote.Quantidade };
        }
    }
}

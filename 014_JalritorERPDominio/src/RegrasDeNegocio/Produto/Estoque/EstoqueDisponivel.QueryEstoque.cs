/*
 * Builds the database query that supplies current stock rows for the available-stock calculation
 * in this partial class. `QueryEstoque` reads either the per-product stock view or the per-lot
 * stock view, depending on `ConsultaPorLoteGrade`. It keeps only rows whose company and stock type
 * appear in the caller's lists, and reshapes each row into an `Entidades.EstoqueDisponivel`. Each
 * view row fills exactly one of fifteen stock slots and carries the formula operators read from
 * `_mvFormulaEstoqueDisponivel`. The order, production and balance quantities are left at zero in
 * this query. The result is an unexecuted `IQueryable`, so the caller decides when it runs and how
 * rows are combined.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Returns a deferred query: nothing is read from `db` until the caller enumerates it. The
        /// filters use `Contains` on the two lists, so an empty `codEmpresas` or `tipoEstoque` list
        /// yields no rows. Duplicate entries in a list do not duplicate rows, since they only widen
        /// the set of accepted values. Each view row becomes one result object, and the method does
        /// not group or sum. For example, a product with stock type 1 and stock type 3 in the same
        /// company comes back as two objects, one with only slot 1 filled and one with only slot 3
        /// filled.
        /// </summary>
        IQueryable<Entidades.EstoqueDisponivel> QueryEstoque(List<int> codEmpresas, List<int> tipoEstoque) 
        {
            // The flag is read once, when the method is called, so it picks which view the query
            // is built on. Both branches project into the same type with the same member
            // assignments, so callers get one row shape whichever view is used. The only
            // difference is where the rows come from and what goes into `LoteGrade`.
            if(!this.ConsultaPorLoteGrade)
                return from est in db.VIEW_ProdutosEstoque
                       where codEmpresas.Contains(est.CodEmpresas)
                       && tipoEstoque.Contains(est.TipoEstoque)
                       select new Entidades.EstoqueDisponivel()
                       {
                           // Without lot detail, `LoteGrade` is set to an empty string, so rows
                           // still have a lot value. Each `EstoqueAtualN` takes the row's
                           // `EstoqueAtual` only when `TipoEstoque` equals N, and every other slot
                           // is 0.0000. For example, a row with `TipoEstoque` 3 and `EstoqueAtual`
                           // 12.5 gives `EstoqueAtual3` = 12.5 and the other fourteen slots 0. A
                           // stock type that passes the filter but lies outside 1–15 produces a
                           // row with every slot at zero. Every row gets the same fifteen
                           // `OperadorEstoqueAtualN` values from `_mvFormulaEstoqueDisponivel`.
                           // The service order, pre-sale, purchase and sales order, future
                           // delivery and production quantities, their `Cod` fields and `Saldo`
                           // are all set to zero here. Only their operators are copied from the
                           // formula object.
                           CodProdutos = est.CodProdutos,
                           CodEmpresas = est.CodEmpresas,
                           LoteGrade = string.Empty,
                           EstoqueAtual1 = est.TipoEstoque == 1 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                           EstoqueAtual2 = est.TipoEstoque == 2 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                           EstoqueAtual3 = est.TipoEstoque == 3 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                           EstoqueAtual4 = est.TipoEstoque == 4 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                           EstoqueAtual5 = est.TipoEstoque == 5 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                           EstoqueAtual6 = est.TipoEstoque == 6 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                           EstoqueAtual7 = est.TipoEstoque == 7 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                           EstoqueAtual8 = est.TipoEstoque == 8 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                           EstoqueAtual9 = est.TipoEstoque == 9 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                           EstoqueAtual10 = est.TipoEstoque == 10 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                           EstoqueAtual11 = est.TipoEstoque == 11 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                           EstoqueAtual12 = est.TipoEstoque == 12 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                           EstoqueAtual13 = est.TipoEstoque == 13 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                           EstoqueAtual14 = est.TipoEstoque == 14 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                           EstoqueAtual15 = est.TipoEstoque == 15 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                           CodOrdensServicosNew = 0,
                           OrdensServicos = 0.0000M,
                           OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                           CodPreVenda = 0,
                           PreVenda = 0.0000M,
                           OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                           CodPedidosItensCompra = 0,
                           PedidosCompra = 0.0000M,
                           OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,
                           CodPedidosItensVenda = 0,
                           PedidosVenda = 0.0000M,
                           OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,
                           VendaEntregaFutura = 0.0000M,
                           OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0.0000M,
                           OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = 0.0000M,
                           OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = 0.0000M,
                           OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = 0.0000M,
                           OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = 0.0000M,
                           OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0.0000M
                       };
            else
                return from est in db.VIEW_ProdutosEstoqueLote
                       where codEmpresas.Contains(est.CodEmpresas)
                       && tipoEstoque.Contains(est.TipoEstoque)
                       select new Entidades.EstoqueDisponivel()
                       {
                           // With lot detail, rows come from the lot view, and `LoteGrade` carries
                           // that row's `Lote`. As a result, the same product and company appear
                           // once per lot and stock type rather than once per stock type. Every
                           // other assignment below matches the non-lot branch exactly. The value
                           // goes into the slot numbered by `TipoEstoque`, with the other slots at
                           // zero. The formula operators are copied unchanged, and the order,
                           // production and `Saldo` fields start at zero. Keep the two projections
                           // in step when adding or changing a member, or the two modes will
                           // return differently filled objects.
                           CodProdutos = est.CodProdutos,
                           CodEmpresas = est.CodEmpresas,
                           LoteGrade = est.Lote,
                           EstoqueAtual1 = est.TipoEstoque == 1 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                           EstoqueAtual2 = est.TipoEstoque == 2 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                           EstoqueAtual3 = est.TipoEstoque == 3 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                           EstoqueAtual4 = est.TipoEstoque == 4 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                           EstoqueAtual5 = est.TipoEstoque == 5 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                           EstoqueAtual6 = est.TipoEstoque == 6 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                           EstoqueAtual7 = est.TipoEstoque == 7 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                           EstoqueAtual8 = est.TipoEstoque == 8 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                           EstoqueAtual9 = est.TipoEstoque == 9 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                           EstoqueAtual10 = est.TipoEstoque == 10 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                           EstoqueAtual11 = est.TipoEstoque == 11 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                           EstoqueAtual12 = est.TipoEstoque == 12 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                           EstoqueAtual13 = est.TipoEstoque == 13 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                           EstoqueAtual14 = est.TipoEstoque == 14 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                           EstoqueAtual15 = est.TipoEstoque == 15 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                           CodOrdensServicosNew = 0,
                           OrdensServicos = 0.0000M,
                           OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                           CodPreVenda = 0,
                           PreVenda = 0.0000M,
                           OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                           CodPedidosItensCompra = 0,
                           PedidosCompra = 0.0000M,
                           OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,
                           CodPedidosItensVenda = 0,
                           PedidosVenda = 0.0000M,
                           OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,
                           VendaEntregaFutura = 0.0000M,
                           OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0.0000M,
                           OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = 0.0000M,
                           OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = 0.0000M,
                           OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = 0.0000M,
                           OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = 0.0000M,
                           OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0.0000M
                       };
        }
    }
}

/*
 * Builds a deferred query of stock-availability rows that carry only sales-order item quantities
 * for the given companies. Every other quantity column is set to zero, while each operator column
 * is copied from this class's matching Operador field. ConsultaPorLoteGrade picks the shape. When
 * it is false, each order item gives one row with an empty LoteGrade. When it is true, order items
 * are left-joined to their lots, giving one row per lot. The query then drops any order item
 * listed in CodPedidosItensVendaDesconsiderar and returns without running.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel {

        /// <summary>
        /// Returns an IQueryable built on the shared db context. Nothing runs here, so the caller
        /// can add filters, combine it with other queries or run it. An empty codEmpresas list
        /// matches no rows in either branch.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryPedidosVenda(List<int> codEmpresas)
        {
            // Both branches assign this, and the exclusion filter below may wrap it before it is
            // returned.
            IQueryable<Entidades.EstoqueDisponivel> qry;

                // Without lot/grade detail the view rows map one to one: PedidosVenda is the order
                // item's whole quantity and LoteGrade is empty, so all rows for a product and
                // company share the same empty lot key.
                if (!ConsultaPorLoteGrade)
                    qry = db.VIEW_EstoqueDisponivelSaldoPedidosVenda.Where(ped => codEmpresas.Contains(ped.CodEmpresas)).Select(ped => new Entidades.EstoqueDisponivel() {
                        CodProdutos = ped.CodProdutos,
                        CodEmpresas = ped.CodEmpresas,
                        LoteGrade = String.Empty,
                        EstoqueAtual1 = 0,
                        OperadorEstoqueAtual1 = OperadorTipoEstoque1,
                        EstoqueAtual2 = 0,
                        OperadorEstoqueAtual2 = OperadorTipoEstoque2,
                        EstoqueAtual3 = 0,
                        OperadorEstoqueAtual3 = OperadorTipoEstoque3,
                        EstoqueAtual4 = 0,
                        OperadorEstoqueAtual4 = OperadorTipoEstoque4,
                        EstoqueAtual5 = 0,
                        OperadorEstoqueAtual5 = OperadorTipoEstoque5,
                        EstoqueAtual6 = 0,
                        OperadorEstoqueAtual6 = OperadorTipoEstoque6,
                        EstoqueAtual7 = 0,
                        OperadorEstoqueAtual7 = OperadorTipoEstoque7,
                        EstoqueAtual8 = 0,
                        OperadorEstoqueAtual8 = OperadorTipoEstoque8,
                        EstoqueAtual9 = 0,
                        OperadorEstoqueAtual9 = OperadorTipoEstoque9,
                        EstoqueAtual10 = 0,
                        OperadorEstoqueAtual10 = OperadorTipoEstoque10,
                        EstoqueAtual11 = 0,
                        OperadorEstoqueAtual11 = OperadorTipoEstoque11,
                        EstoqueAtual12 = 0,
                        OperadorEstoqueAtual12 = OperadorTipoEstoque12,
                        EstoqueAtual13 = 0,
                        OperadorEstoqueAtual13 = OperadorTipoEstoque13,
                        EstoqueAtual14 = 0,
                        OperadorEstoqueAtual14 = OperadorTipoEstoque14,
                        EstoqueAtual15 = 0,
                        OperadorEstoqueAtual15 = OperadorTipoEstoque15,
                        CodOrdensServicosNew = 0,
                        OrdensServicos = 0,
                        OperadorOrdensServicos = OperadorOrdensServicos,
                        CodPreVenda = 0,
                        PreVenda = 0,
                        OperadorPreVenda = OperadorPreVenda,
                        CodPedidosItensCompra = 0,
                        PedidosCompra = 0,
                        OperadorPedidosCompra = OperadorPedidosCompra,
                        CodPedidosItensVenda = ped.CodPedidosItens,
                        PedidosVenda = ped.Quantidade,
                        OperadorPedidosVenda = OperadorPedidosVenda,
                        VendaEntregaFutura = 0,
                        OperadorVendaEntregaFutura = OperadorVendaEntregaFutura,
                        CompraEntregaFutura = 0,
                        OperadorCompraEntregaFutura = OperadorCompraEntregaFutura,
                        Producao = 0,
                        OperadorProducao = OperadorProducao,
                        Producoes = 0,
                        OperadorProducoes = OperadorProducoes,
                        ProducoesComponentes = 0,
                        OperadorProducoesComponentes = OperadorProducoesComponentes,
                        ProducoesSementesEtapas = 0,
                        OperadorProducoesSementesEtapas = OperadorProducoesSementesEtapas,
                        Saldo = 0,
                    });
                else
                {
                    // SelectMany over a Where with DefaultIfEmpty is a left outer join, so an
                    // order item with no rows in TAB_PedidosItensLote still yields one row with
                    // itl missing. Example: an item of 10 units split into lots A=6 and B=4 gives
                    // two rows, A with 6 and B with 4. An item with no lot rows gives one row with
                    // LoteGrade "" and PedidosVenda 10. Here the company filter is applied after
                    // the join, but it tests only fields of ped, so it keeps the same order items
                    // as the other branch.
                    qry = db.VIEW_EstoqueDisponivelSaldoPedidosVenda.SelectMany(ped => db.TAB_PedidosItensLote.Where(x => x.CodPedidosItens == ped.CodPedidosItens).DefaultIfEmpty(), (ped, itl) => new
                    {
                        ped,
                        itl
                    }).Where(pedLote => codEmpresas.Contains(pedLote.ped.CodEmpresas))
                        .Select(pedLote => new Entidades.EstoqueDisponivel()
                        {
                            CodProdutos = pedLote.ped.CodProdutos,
                            CodEmpresas = pedLote.ped.CodEmpresas,
                            LoteGrade = (pedLote.itl.Lote ?? ""),
                            EstoqueAtual1 = 0,
                            OperadorEstoqueAtual1 = OperadorTipoEstoque1,
                            EstoqueAtual2 = 0,
                            OperadorEstoqueAtual2 = OperadorTipoEstoque2,
                            EstoqueAtual3 = 0,
                            OperadorEstoqueAtual3 = OperadorTipoEstoque3,
                            EstoqueAtual4 = 0,
                            OperadorEstoqueAtual4 = OperadorTipoEstoque4,
                            EstoqueAtual5 = 0,
                            OperadorEstoqueAtual5 = OperadorTipoEstoque5,
                            EstoqueAtual6 = 0,
                            OperadorEstoqueAtual6 = OperadorTipoEstoque6,
                            EstoqueAtual7 = 0,
                            OperadorEstoqueAtual7 = OperadorTipoEstoque7,
                            EstoqueAtual8 = 0,
                            OperadorEstoqueAtual8 = OperadorTipoEstoque8,
                            EstoqueAtual9 = 0,
                            OperadorEstoqueAtual9 = OperadorTipoEstoque9,
                            EstoqueAtual10 = 0,
                            OperadorEstoqueAtual10 = OperadorTipoEstoque10,
                            EstoqueAtual11 = 0,
                            OperadorEstoqueAtual11 = OperadorTipoEstoque11,
                            EstoqueAtual12 = 0,
                            OperadorEstoqueAtual12 = OperadorTipoEstoque12,
                            EstoqueAtual13 = 0,
                            OperadorEstoqueAtual13 = OperadorTipoEstoque13,
                            EstoqueAtual14 = 0,
                            OperadorEstoqueAtual14 = OperadorTipoEstoque14,
                            EstoqueAtual15 = 0,
                            OperadorEstoqueAtual15 = OperadorTipoEstoque15,
                            CodOrdensServicosNew = 0,
                            OrdensServicos = 0,
                            OperadorOrdensServicos = OperadorOrdensServicos,
                            CodPreVenda = 0,
                            PreVenda = 0,
                            OperadorPreVenda = OperadorPreVenda,
                            CodPedidosItensCompra = 0,
                            PedidosCompra = 0,
                            OperadorPedidosCompra = OperadorPedidosCompra,
                            CodPedidosItensVenda = pedLote.ped.CodPedidosItens,
                            PedidosVenda = (
                                (pedLote.itl.Quantidade == null) ? pedLote.ped.Quantidade : 
                                (pedLote.itl.Quantidade ?? 0)),
                            OperadorPedidosVenda = OperadorPedidosVenda,
                            VendaEntregaFutura = 0,
                            OperadorVendaEntregaFutura = OperadorVendaEntregaFutura,
                            CompraEntregaFutura = 0,
                            OperadorCompraEntregaFutura = OperadorCompraEntregaFutura,
                            Producao = 0,
                            OperadorProducao = OperadorProducao,
                            Producoes = 0,
                            OperadorProducoes = OperadorProducoes,
                            ProducoesComponentes = 0,
                            OperadorProducoesComponentes = OperadorProducoesComponentes,
                            ProducoesSementesEtapas = 0,
                            OperadorProducoesSementesEtapas = OperadorProducoesSementesEtapas,
                            Saldo = 0
                        });
                }
                // A null or empty exclusion list skips this block, so no order item is filtered
                // out.
                if (CodPedidosItensVendaDesconsiderar != null && CodPedidosItensVendaDesconsiderar.Count > 0)
                {
                    // PredicateBuilder.True starts from a predicate that accepts every row, so the
                    // And below leaves only the exclusion test.
                    var pr = LinqKit.PredicateBuilder.True<Entidades.EstoqueDisponivel>();
                    // Rows whose CodPedidosItensVenda is in the list are removed, including every
                    // lot row of that order item in the lot branch.
                    pr = pr.And(x => !CodPedidosItensVendaDesconsiderar.Contains(x.CodPedidosItensVenda));
                    // AsExpandable lets LinqKit expand the composed predicate into a plain
                    // expression before the query provider translates it.
                    qry = qry.AsExpandable().Where(pr);
                }

            // The caller gets the query unexecuted and runs it whenever it is enumerated.
            return qry;
        }
                
    }
}

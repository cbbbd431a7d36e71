/*
 * Builds a deferred Entity Framework query that turns open purchase-order item balances, taken
 * from the VIEW_EstoqueDisponivelSaldoPedidosCompra view, into EstoqueDisponivel rows. In each
 * row, only the purchase-order fields carry values. Every other quantity is zero, and every
 * operator is copied from the instance's operator properties. The ConsultaPorLoteGrade flag
 * decides whether rows are split by lot. The shared CodPedidosItensCompraDesconsiderar list can
 * then remove chosen order items before the query is returned unexecuted to the caller.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Returns one row per purchase-order item balance for the given companies. An empty
        /// codEmpresas list matches nothing and yields no rows. Nothing runs against the database
        /// until the caller enumerates or composes the result.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryPedidosCompra(List<int> codEmpresas)
        {
            IQueryable<Entidades.EstoqueDisponivel> query;
            // Without lot splitting, each view row maps to exactly one result row, with an empty
            // LoteGrade and the full open quantity in PedidosCompra.
            if (!ConsultaPorLoteGrade)
            {
                // codEmpresas.Contains is translated into a SQL IN filter on the company code.
                query = db.VIEW_EstoqueDisponivelSaldoPedidosCompra.Where(ped => codEmpresas.Contains(ped.CodEmpresas)).Select
                (
                    ped => new Entidades.EstoqueDisponivel
                    {
                        CodProdutos = ped.CodProdutos,
                        CodEmpresas = ped.CodEmpresas,
                        LoteGrade = String.Empty,
                        EstoqueAtual1 = 0m, OperadorEstoqueAtual1 = OperadorTipoEstoque1,
                        EstoqueAtual2 = 0m, OperadorEstoqueAtual2 = OperadorTipoEstoque2,
                        EstoqueAtual3 = 0m, OperadorEstoqueAtual3 = OperadorTipoEstoque3,
                        EstoqueAtual4 = 0m, OperadorEstoqueAtual4 = OperadorTipoEstoque4,
                        EstoqueAtual5 = 0m, OperadorEstoqueAtual5 = OperadorTipoEstoque5,
                        EstoqueAtual6 = 0m, OperadorEstoqueAtual6 = OperadorTipoEstoque6,
                        EstoqueAtual7 = 0m, OperadorEstoqueAtual7 = OperadorTipoEstoque7,
                        EstoqueAtual8 = 0m, OperadorEstoqueAtual8 = OperadorTipoEstoque8,
                        EstoqueAtual9 = 0m, OperadorEstoqueAtual9 = OperadorTipoEstoque9,
                        EstoqueAtual10 = 0m, OperadorEstoqueAtual10 = OperadorTipoEstoque10,
                        EstoqueAtual11 = 0m, OperadorEstoqueAtual11 = OperadorTipoEstoque11,
                        EstoqueAtual12 = 0m, OperadorEstoqueAtual12 = OperadorTipoEstoque12,
                        EstoqueAtual13 = 0m, OperadorEstoqueAtual13 = OperadorTipoEstoque13,
                        EstoqueAtual14 = 0m, OperadorEstoqueAtual14 = OperadorTipoEstoque14,
                        EstoqueAtual15 = 0m, OperadorEstoqueAtual15 = OperadorTipoEstoque15,
                        CodOrdensServicosNew = 0, OrdensServicos = 0m, OperadorOrdensServicos = OperadorOrdensServicos,
                        CodPreVenda = 0, PreVenda = 0m, OperadorPreVenda = OperadorPreVenda,
                        CodPedidosItensCompra = ped.CodPedidosItens, PedidosCompra = ped.Quantidade, OperadorPedidosCompra = OperadorPedidosCompra,
                        CodPedidosItensVenda = 0, PedidosVenda = 0m, OperadorPedidosVenda = OperadorPedidosVenda,
                        VendaEntregaFutura = 0m, OperadorVendaEntregaFutura = OperadorVendaEntregaFutura,
                        CompraEntregaFutura = 0m, OperadorCompraEntregaFutura = OperadorCompraEntregaFutura,
                        Producao = 0m, OperadorProducao = OperadorProducao,
                        Producoes = 0m, OperadorProducoes = OperadorProducoes,
                        ProducoesComponentes = 0m, OperadorProducoesComponentes = OperadorProducoesComponentes,
                        ProducoesSementesEtapas = 0m, OperadorProducoesSementesEtapas = OperadorProducoesSementesEtapas,
                        Saldo = 0m
                    }
                );
            }
            else
            {
                // This is a left join to TAB_PedidosItensLote. An order item with several lot rows
                // produces one result row per lot, while an item with no lot rows still produces a
                // single row because of DefaultIfEmpty.
                query = (from ped in db.VIEW_EstoqueDisponivelSaldoPedidosCompra
                         from itl in db.TAB_PedidosItensLote.Where(x => x.CodPedidosItens == ped.CodPedidosItens).DefaultIfEmpty()
                         where codEmpresas.Contains(ped.CodEmpresas)
                         select new Entidades.EstoqueDisponivel
                         {
                             // CodPedidosItensCompra keeps the order item code on every row,
                             // including lot-split rows, so the exclusion filter below can still
                             // match them.
                             CodProdutos = ped.CodProdutos,
                             CodEmpresas = ped.CodEmpresas,
                             LoteGrade = itl.Lote ?? "",
                             EstoqueAtual1 = 0m, OperadorEstoqueAtual1 = OperadorTipoEstoque1,
                             EstoqueAtual2 = 0m, OperadorEstoqueAtual2 = OperadorTipoEstoque2,
                             EstoqueAtual3 = 0m, OperadorEstoqueAtual3 = OperadorTipoEstoque3,
                             EstoqueAtual4 = 0m, OperadorEstoqueAtual4 = OperadorTipoEstoque4,
                             EstoqueAtual5 = 0m, OperadorEstoqueAtual5 = OperadorTipoEstoque5,
                             EstoqueAtual6 = 0m, OperadorEstoqueAtual6 = OperadorTipoEstoque6,
                             EstoqueAtual7 = 0m, OperadorEstoqueAtual7 = OperadorTipoEstoque7,
                             EstoqueAtual8 = 0m, OperadorEstoqueAtual8 = OperadorTipoEstoque8,
                             EstoqueAtual9 = 0m, OperadorEstoqueAtual9 = OperadorTipoEstoque9,
                             EstoqueAtual10 = 0m, OperadorEstoqueAtual10 = OperadorTipoEstoque10,
                             EstoqueAtual11 = 0m, OperadorEstoqueAtual11 = OperadorTipoEstoque11,
                             EstoqueAtual12 = 0m, OperadorEstoqueAtual12 = OperadorTipoEstoque12,
                             EstoqueAtual13 = 0m, OperadorEstoqueAtual13 = OperadorTipoEstoque13,
                             EstoqueAtual14 = 0m, OperadorEstoqueAtual14 = OperadorTipoEstoque14,
                             EstoqueAtual15 = 0m, OperadorEstoqueAtual15 = OperadorTipoEstoque15,
                             CodOrdensServicosNew = 0, OrdensServicos = 0m, OperadorOrdensServicos = OperadorOrdensServicos,
                             CodPreVenda = 0, PreVenda = 0m, OperadorPreVenda = OperadorPreVenda,
                             CodPedidosItensCompra = ped.CodPedidosItens, PedidosCompra = itl.Quantidade == null ? ped.Quantidade : itl.Quantidade ?? 0m, OperadorPedidosCompra = OperadorPedidosCompra,
                             CodPedidosItensVenda = 0, PedidosVenda = 0m, OperadorPedidosVenda = OperadorPedidosVenda,
                             VendaEntregaFutura = 0m, OperadorVendaEntregaFutura = OperadorVendaEntregaFutura,
                             CompraEntregaFutura = 0m, OperadorCompraEntregaFutura = OperadorCompraEntregaFutura,
                             Producao = 0m, OperadorProducao = OperadorProducao,
                             Producoes = 0m, OperadorProducoes = OperadorProducoes,
                             ProducoesComponentes = 0m, OperadorProducoesComponentes = OperadorProducoesComponentes,
                             ProducoesSementesEtapas = 0m, OperadorProducoesSementesEtapas = OperadorProducoesSementesEtapas,
                             Saldo = 0m
                         }
                );
            }

            // The exclusion is applied only when the list is non-null and non-empty, so both null
            // and empty leave the query unfiltered.
            if (CodPedidosItensCompraDesconsiderar != null && CodPedidosItensCompraDesconsiderar.Count > 0)
            {
                // Starting from an always-true predicate and ANDing the exclusion gives the usual
                // LinqKit composition pattern. Further conditions can be chained with And in the
                // same way.
                var predicate = PredicateBuilder.True<Entidades.EstoqueDisponivel>();
                predicate = predicate.And(x => !CodPedidosItensCompraDesconsiderar.Contains(x.CodPedidosItensCompra));
                // PredicateBuilder.And combines expressions through invocation expressions, which
                // Entity Framework cannot translate on its own. AsExpandable rewrites them into
                // plain expressions before SQL is generated.
                query = query.AsExpandable().Where(predicate);
            }

            // Because the query is still deferred, any Where or Select the caller adds is
            // translated into the same SQL statement.
            return query;
        }
    }
}

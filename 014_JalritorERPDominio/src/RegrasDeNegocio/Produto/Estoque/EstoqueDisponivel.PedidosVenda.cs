/*
 * Builds a deferred Entity Framework query that turns sales order balances from
 * VIEW_EstoqueDisponivelSaldoPedidos into Entidades.EstoqueDisponivel rows for the given
 * companies. Only the sales order columns (CodPedidosItensVenda and PedidosVenda) carry values.
 * Every other quantity is zero, and each operator field is copied from
 * _mvFormulaEstoqueDisponivel. ConsultaPorLoteGrade picks one of two shapes: one row per order
 * item with an empty LoteGrade, or one row per lot of each order item. Items listed in
 * CodPedidosItensVendaDesconsiderar are then filtered out, and the query is returned without
 * running it.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using VIEW_EstoqueDisponivelSaldoPedidos = Jalritor.ERP.Dominio.Repositorio.ModelERP.VIEW_EstoqueDisponivelSaldoPedidos;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Only rows whose Tipo is "V" and whose company is in codEmpresas are kept. Contains
        /// becomes an IN list in SQL, so an empty codEmpresas matches no company and the query
        /// yields no rows. Nothing runs against the database here; the caller's enumeration
        /// executes the query.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryPedidosVenda(List<int> codEmpresas)
        {
            // Both branches assign this variable with the same row shape, so the exclusion filter
            // below can be applied to either of them.
            IQueryable<Entidades.EstoqueDisponivel> estoqueDisponivel;

            // Without the lot breakdown, each matching view row maps to exactly one result row,
            // and LoteGrade is set to an empty string rather than null.
            if (!ConsultaPorLoteGrade)
            {
                // PedidosVenda takes the view's Quantidade unchanged. Every other balance column
                // is zero, so this query contributes only to the sales order part of the formula.
                estoqueDisponivel = db.VIEW_EstoqueDisponivelSaldoPedidos
                    .Where(ped => ped.Tipo.Equals("V")
                    && (codEmpresas.Contains(ped.CodEmpresas)))
                    .Select(ped => new Entidades.EstoqueDisponivel()
                    {
                        CodProdutos = ped.CodProdutos,
                        CodEmpresas = ped.CodEmpresas,

                        LoteGrade = string.Empty,

                        EstoqueAtual1 = 0,
                        OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,

                        EstoqueAtual2 = 0,
                        OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,

                        EstoqueAtual3 = 0,
                        OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,

                        EstoqueAtual4 = 0,
                        OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,

                        EstoqueAtual5 = 0,
                        OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,

                        EstoqueAtual6 = 0,
                        OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,

                        EstoqueAtual7 = 0,
                        OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,

                        EstoqueAtual8 = 0,
                        OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,

                        EstoqueAtual9 = 0,
                        OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,

                        EstoqueAtual10 = 0,
                        OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,

                        EstoqueAtual11 = 0,
                        OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,

                        EstoqueAtual12 = 0,
                        OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,

                        EstoqueAtual13 = 0,
                        OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,

                        EstoqueAtual14 = 0,
                        OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,

                        EstoqueAtual15 = 0,
                        OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,

                        CodOrdensServicosNew = 0,
                        OrdensServicos = 0,
                        OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,

                        CodPreVenda = 0,
                        PreVenda = 0,
                        OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,

                        CodPedidosItensCompra = 0,
                        PedidosCompra = 0,
                        OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,

                        CodPedidosItensVenda = ped.CodPedidosItens,
                        PedidosVenda = ped.Quantidade,
                        OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,

                        VendaEntregaFutura = 0,
                        OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,

                        CompraEntregaFutura = 0,
                        OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,

                        Producao = 0,
                        OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,

                        Producoes = 0,
                        OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,

                        ProducoesComponentes = 0,
                        OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,

                        ProducoesSementesEtapas = 0,
                        OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,

                        Saldo = 0

                    });
            }
            else
            {
                // SelectMany over a filtered set with DefaultIfEmpty acts as a left join to
                // TAB_PedidosItensLote on CodPedidosItens, so order items without any lot rows are
                // still kept. For example, an item of quantity 10 split into lot A with 4 and lot
                // B with 6 gives two rows, A/4 and B/6. An item with no lot rows gives one row
                // with itl null, LoteGrade "" and quantity 10. When itl is null the lot columns
                // read as null in SQL, which is why Lote falls back to "" and the quantity test
                // below checks for null.
                estoqueDisponivel = db.VIEW_EstoqueDisponivelSaldoPedidos
                    .SelectMany(ped => db.TAB_PedidosItensLote.Where(x => x.CodPedidosItens == ped.CodPedidosItens).DefaultIfEmpty(), (ped, itl) => new { ped, itl })
                    .Where(x => x.ped.Tipo.Equals("V")
                    && (codEmpresas.Contains(x.ped.CodEmpresas)))
                    .Select(ped => new Entidades.EstoqueDisponivel()
                    {
                        CodProdutos = ped.ped.CodProdutos,
                        CodEmpresas = ped.ped.CodEmpresas,

                        LoteGrade = ped.itl.Lote ?? "",

                        EstoqueAtual1 = 0,
                        OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,

                        EstoqueAtual2 = 0,
                        OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,

                        EstoqueAtual3 = 0,
                        OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,

                        EstoqueAtual4 = 0,
                        OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,

                        EstoqueAtual5 = 0,
                        OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,

                        EstoqueAtual6 = 0,
                        OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,

                        EstoqueAtual7 = 0,
                        OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,

                        EstoqueAtual8 = 0,
                        OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,

                        EstoqueAtual9 = 0,
                        OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,

                        EstoqueAtual10 = 0,
                        OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,

                        EstoqueAtual11 = 0,
                        OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,

                        EstoqueAtual12 = 0,
                        OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,

                        EstoqueAtual13 = 0,
                        OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,

                        EstoqueAtual14 = 0,
                        OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,

                        EstoqueAtual15 = 0,
                        OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,

                        CodOrdensServicosNew = 0,
                        OrdensServicos = 0,
                        OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,

                        CodPreVenda = 0,
                        PreVenda = 0,
                        OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,

                        CodPedidosItensCompra = 0,
                        PedidosCompra = 0,
                        OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador,

                        CodPedidosItensVenda = ped.ped.CodPedidosItens,
                        PedidosVenda = ped.itl.Quantidade == null ? ped.ped.Quantidade : (ped.itl.Quantidade ?? 0),
                        OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,

                        VendaEntregaFutura = 0,
                        OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,

                        CompraEntregaFutura = 0,
                        OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,

                        Producao = 0,
                        OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,

                        Producoes = 0,
                        OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,

                        ProducoesComponentes = 0,
                        OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,

                        ProducoesSementesEtapas = 0,
                        OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,

                        Saldo = 0                        
                    });
            }

            // Both a null list and an empty list skip the filter, so every sales order item is
            // kept in those cases.
            if (CodPedidosItensVendaDesconsiderar != null && CodPedidosItensVendaDesconsiderar.Count > 0)
            {
                // The predicate starts from PredicateBuilder.True, so And-ing the single exclusion
                // condition gives a predicate that is just that condition.
                var predicate = PredicateBuilder.True<Entidades.EstoqueDisponivel>();
                // CodPedidosItensVendaDesconsiderar.Contains becomes a NOT IN on
                // CodPedidosItensVenda. In the lot branch this drops every lot row of an excluded
                // item, because all those rows share the item's code.
                predicate = predicate.And(x => !CodPedidosItensVendaDesconsiderar.Contains(x.CodPedidosItensVenda));
                // AsExpandable wraps the query in LinqKit's expandable provider, so the predicate
                // built by PredicateBuilder is rewritten into an expression Entity Framework can
                // translate before it reaches the provider.
                estoqueDisponivel = estoqueDisponivel.AsExpandable().Where(predicate);
            }

            // The returned query is still deferred, and further operators added by the caller are
            // composed into the same SQL statement.
            return estoqueDisponivel;
        }
    }
}

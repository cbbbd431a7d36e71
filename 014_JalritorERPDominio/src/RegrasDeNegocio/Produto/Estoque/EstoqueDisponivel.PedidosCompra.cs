/*
 * Builds the purchase-order part of the available-stock query as a deferred Entity Framework query
 * over VIEW_EstoqueDisponivelSaldoPedidos, keeping only rows of type "C" that belong to the
 * requested companies. Each result row is an EstoqueDisponivel whose only nonzero quantity is
 * PedidosCompra, while every stock component still carries its operator from
 * _mvFormulaEstoqueDisponivel. When ConsultaPorLoteGrade is set, quantities are split per lot
 * through a left join with TAB_PedidosItensLote. Otherwise each order item gives one row with an
 * empty lot. Order items listed in CodPedidosItensCompraDesconsiderar are then filtered out with a
 * LinqKit predicate, and the query is returned without being run.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Data.Entity.Core.Objects;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Reads the instance members db, _mvFormulaEstoqueDisponivel, ConsultaPorLoteGrade and
        /// CodPedidosItensCompraDesconsiderar while the query is being built. Nothing runs against
        /// the database here, so db must still be usable when the caller enumerates the result. An
        /// empty codEmpresas list makes the Contains filter match nothing, which gives an empty
        /// result rather than every company.
        /// </summary>
        private IQueryable<ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel> QueryPedidosCompra(List<int> codEmpresas)
        {
            // Lot-split variant. The into/DefaultIfEmpty pair makes this a left join, so an order
            // item with no rows in TAB_PedidosItensLote is still returned once, with popei null.
            // An item with lot rows gives one row per lot. The cast to int? makes the key types on
            // both sides of the join match.
            var rEstoqueDipsPedido = (from ped in db.VIEW_EstoqueDisponivelSaldoPedidos
                                      where ped.Tipo.Equals("C") && codEmpresas.Contains(ped.CodEmpresas)
                                    join itl in db.TAB_PedidosItensLote on (int?)ped.CodPedidosItens equals itl.CodPedidosItens into lopei
                                      from popei in lopei.DefaultIfEmpty()
                                      select new ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel
                                      {
                                          // LoteGrade falls back to "" when the item has no lot
                                          // row. PedidosCompra takes the lot quantity when one
                                          // exists and the item quantity from the view otherwise.
                                          // For example, an item of 10 units recorded as lot A
                                          // with 4 and lot B with 6 gives two rows (A, 4) and (B,
                                          // 6). An item of 10 with no lot rows gives one row ("",
                                          // 10). Every other quantity is fixed at 0.0000M.
                                          CodProdutos = ped.CodProdutos,
                                          CodEmpresas = ped.CodEmpresas,
                                          LoteGrade = popei.Lote ?? "",
                                          EstoqueAtual1 = 0.0000M,
                                          OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                                          EstoqueAtual2 = 0.0000M,
                                          OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                                          EstoqueAtual3 = 0.0000M,
                                          OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                                          EstoqueAtual4 = 0.0000M,
                                          OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                                          EstoqueAtual5 = 0.0000M,
                                          OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                                          EstoqueAtual6 = 0.0000M,
                                          OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                                          EstoqueAtual7 = 0.0000M,
                                          OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                                          EstoqueAtual8 = 0.0000M,
                                          OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                                          EstoqueAtual9 = 0.0000M,
                                          OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                                          EstoqueAtual10 = 0.0000M,
                                          OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                                          EstoqueAtual11 = 0.0000M,
                                          OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                                          EstoqueAtual12 = 0.0000M,
                                          OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                                          EstoqueAtual13 = 0.0000M,
                                          OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                                          EstoqueAtual14 = 0.0000M,
                                          OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                                          EstoqueAtual15 = 0.0000M,
                                          OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                                          CodOrdensServicosNew = 0,
                                          OrdensServicos = 0.0000M,
                                          OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                                          CodPreVenda = 0,
                                          PreVenda = 0.0000M,
                                          OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                                          CodPedidosItensCompra = ped.CodPedidosItens,
                                          PedidosCompra = popei.Quantidade == null ? ped.Quantidade: popei.Quantidade ?? 0.0000M,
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
                                      });

            // Without a lot-based query the lot split is not wanted, so the query above is
            // replaced wholesale. Because LINQ to Entities queries are deferred, the discarded
            // join is never sent to the database.
            if (!ConsultaPorLoteGrade) {

                // With no join, each matching view row yields exactly one result row. The whole
                // item quantity therefore stays together instead of being spread across lots. The
                // view filter is the same as in the lot variant, so both variants cover the same
                // order items.
                rEstoqueDipsPedido = (from ped in db.VIEW_EstoqueDisponivelSaldoPedidos
                                          where ped.Tipo.Equals("C") && codEmpresas.Contains(ped.CodEmpresas)
                                          select new ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel
                                          {
                                              // This initializer mirrors the lot variant field for
                                              // field; only LoteGrade (always "") and
                                              // PedidosCompra (always ped.Quantidade) differ. A
                                              // column added to one projection has to be added to
                                              // the other as well, or the two branches will
                                              // produce rows of different content.
                                              CodProdutos = ped.CodProdutos,
                                              CodEmpresas = ped.CodEmpresas,
                                              LoteGrade = "",
                                              EstoqueAtual1 = 0.0000M,
                                              OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador,
                                              EstoqueAtual2 = 0.0000M,
                                              OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador,
                                              EstoqueAtual3 = 0.0000M,
                                              OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador,
                                              EstoqueAtual4 = 0.0000M,
                                              OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador,
                                              EstoqueAtual5 = 0.0000M,
                                              OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador,
                                              EstoqueAtual6 = 0.0000M,
                                              OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador,
                                              EstoqueAtual7 = 0.0000M,
                                              OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador,
                                              EstoqueAtual8 = 0.0000M,
                                              OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador,
                                              EstoqueAtual9 = 0.0000M,
                                              OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador,
                                              EstoqueAtual10 = 0.0000M,
                                              OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador,
                                              EstoqueAtual11 = 0.0000M,
                                              OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador,
                                              EstoqueAtual12 = 0.0000M,
                                              OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador,
                                              EstoqueAtual13 = 0.0000M,
                                              OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador,
                                              EstoqueAtual14 = 0.0000M,
                                              OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador,
                                              EstoqueAtual15 = 0.0000M,
                                              OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador,
                                              CodOrdensServicosNew = 0,
                                              OrdensServicos = 0.0000M,
                                              OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador,
                                              CodPreVenda = 0,
                                              PreVenda = 0.0000M,
                                              OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador,
                                              CodPedidosItensCompra = ped.CodPedidosItens,
                                              PedidosCompra = ped.Quantidade,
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
                                          });
            }

            // A null or empty exclusion list skips filtering entirely, so every order item
            // selected above is kept.
            if (CodPedidosItensCompraDesconsiderar != null && CodPedidosItensCompraDesconsiderar.Count > 0)
            {
                // PredicateBuilder.True starts from an always-true expression, so the And below
                // leaves exactly one condition, the exclusion.
                var ropcodigo = PredicateBuilder.True<ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel>();

                // The exclusion is checked against CodPedidosItensCompra, which both projections
                // copy from ped.CodPedidosItens. In the lot variant, all lot rows of an excluded
                // item are therefore dropped together. The list is captured by the lambda and read
                // when the query is translated, not when this line runs.
                ropcodigo = ropcodigo.And(x => !CodPedidosItensCompraDesconsiderar.Contains(x.CodPedidosItensCompra));

                // AsExpandable lets LinqKit expand the composed predicate into a plain expression
                // tree that the Entity Framework provider can translate to SQL. It is applied
                // after the branch, so the filter covers whichever variant was chosen.
                rEstoqueDipsPedido = rEstoqueDipsPedido.AsExpandable().Where(ropcodigo);
            }

            // The query is returned still unexecuted, so callers can compose further operators
            // before a single SQL statement is produced.
            return rEstoqueDipsPedido;
        }
    }
}

/*
 * Builds a deferred query that turns the future-delivery sales view into available-stock rows for
 * a chosen set of companies. Each row keeps the full available-stock shape, but only the
 * future-delivery sale column carries a quantity. Every other quantity and Saldo are set to zero.
 * Every operator field is copied from _mvFormulaEstoqueDisponivel, so each row carries the same
 * operator set as the formula configuration. Nothing runs against the database until the returned
 * IQueryable is enumerated.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Entidades = Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        #region Venda Futura
        /// <summary>
        /// Returns an unexecuted IQueryable, so callers can add filters, projections or unions
        /// before the query is sent. If codEmpresas is empty, Contains is false for every view row
        /// and the query yields no rows. Duplicate company codes in the list match nothing extra,
        /// since the filter only tests membership.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryVendaFutura(List<int> codEmpresas)
        {
            // Each view row maps to one result row with LoteGrade set to an empty string, so these
            // rows are not split by lot or grade. For example, a view row with product 10, company
            // 1 and Quantidade 5 becomes a row with VendaEntregaFutura 5. Its fifteen EstoqueAtual
            // values, orders, productions, pre-sales and Saldo are all 0, and its operator fields
            // hold whatever _mvFormulaEstoqueDisponivel defines. Because the operators travel with
            // the row, they do not depend on any other row.
            return db.VIEW_EstoqueDisponivelSaldoVendaEntregaFutura
                .Where(vf => codEmpresas.Contains(vf.CodEmpresas))
                .Select(vf => new Entidades.EstoqueDisponivel()
                {
                    CodProdutos = vf.CodProdutos,
                    CodEmpresas = vf.CodEmpresas,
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

                    CodPedidosItensVenda = 0,
                    PedidosVenda = 0,
                    OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador,

                    VendaEntregaFutura = vf.Quantidade,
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
        #endregion
    }
}

/*
 * Lists the future-delivery purchase quantities for a set of companies as available-stock records.
 * The single method reads the view of future-delivery purchase balances, keeps the rows whose
 * company code is in the given list, and maps each row to an EstoqueDisponivel record. Only the
 * CompraEntregaFutura quantity comes from the view. Every other quantity is zero, and every
 * operator is copied from the shared _mvFormulaEstoqueDisponivel formula settings.
 */
using System.Collections.Generic;
using System.Linq;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Returns one record per matching view row. An empty codEmpresas list matches no row, so
        /// the result is empty.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryCompraFutura(List<int> codEmpresas)
        {
            // Example: a view row with Quantidade 5 becomes a record with CompraEntregaFutura 5,
            // every other quantity 0 and Saldo 0. The row still carries all of the formula's
            // operators, so it has the same shape as records from other stock sources.
            var query1 = from vf in db.VIEW_EstoqueDisponivelSaldoCompraEntregaFutura
                         where codEmpresas.Contains(vf.CodEmpresas)
                         select new Entidades.EstoqueDisponivel() { CodProdutos = vf.CodProdutos, CodEmpresas = vf.CodEmpresas, LoteGrade = string.Empty, EstoqueAtual1 = 0, OperadorEstoqueAtual1 = _mvFormulaEstoqueDisponivel.Estoque1Operador, EstoqueAtual2 = 0, OperadorEstoqueAtual2 = _mvFormulaEstoqueDisponivel.Estoque2Operador, EstoqueAtual3 = 0, OperadorEstoqueAtual3 = _mvFormulaEstoqueDisponivel.Estoque3Operador, EstoqueAtual4 = 0, OperadorEstoqueAtual4 = _mvFormulaEstoqueDisponivel.Estoque4Operador, EstoqueAtual5 = 0, OperadorEstoqueAtual5 = _mvFormulaEstoqueDisponivel.Estoque5Operador, EstoqueAtual6 = 0, OperadorEstoqueAtual6 = _mvFormulaEstoqueDisponivel.Estoque6Operador, EstoqueAtual7 = 0, OperadorEstoqueAtual7 = _mvFormulaEstoqueDisponivel.Estoque7Operador, EstoqueAtual8 = 0, OperadorEstoqueAtual8 = _mvFormulaEstoqueDisponivel.Estoque8Operador, EstoqueAtual9 = 0, OperadorEstoqueAtual9 = _mvFormulaEstoqueDisponivel.Estoque9Operador, EstoqueAtual10 = 0, OperadorEstoqueAtual10 = _mvFormulaEstoqueDisponivel.Estoque10Operador, EstoqueAtual11 = 0, OperadorEstoqueAtual11 = _mvFormulaEstoqueDisponivel.Estoque11Operador, EstoqueAtual12 = 0, OperadorEstoqueAtual12 = _mvFormulaEstoqueDisponivel.Estoque12Operador, EstoqueAtual13 = 0, OperadorEstoqueAtual13 = _mvFormulaEstoqueDisponivel.Estoque13Operador, EstoqueAtual14 = 0, OperadorEstoqueAtual14 = _mvFormulaEstoqueDisponivel.Estoque14Operador, EstoqueAtual15 = 0, OperadorEstoqueAtual15 = _mvFormulaEstoqueDisponivel.Estoque15Operador, CodOrdensServicosNew = 0, OrdensServicos = 0, OperadorOrdensServicos = _mvFormulaEstoqueDisponivel.OrdensServicosOperador, CodPreVenda = 0, PreVenda = 0, OperadorPreVenda = _mvFormulaEstoqueDisponivel.PreVendaOperador, CodPedidosItensCompra = 0, PedidosCompra = 0, OperadorPedidosCompra = _mvFormulaEstoqueDisponivel.PedidosCompraOperador, CodPedidosItensVenda = 0, PedidosVenda = 0, OperadorPedidosVenda = _mvFormulaEstoqueDisponivel.PedidosVendaOperador, VendaEntregaFutura = 0, OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador, CompraEntregaFutura = vf.Quantidade, OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador, Producao = 0, OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador, Producoes = 0, OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador, ProducoesComponentes = 0, OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador, ProducoesSementesEtapas = 0, OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador, Saldo = 0 
                         };
            // The query is returned unenumerated, so the filter and projection run only when the
            // caller enumerates it.
            return query1;
        }
    }
}

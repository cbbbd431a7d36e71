/*
 * Builds a deferred query of available stock for each product, company and lot/grid. It calls
 * FormulaQuery first, then may replace the company list with one from the general configuration.
 * Next it passes a sub-query to AdicionaQuery for each stock source that is configured. The rows
 * that result are grouped, their quantities are summed, and Saldo is derived from each column's
 * sign operator. Nothing reaches the database here; the returned IQueryable runs only when the
 * caller enumerates it.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    /// <summary>
    /// Funçães de controle de estoque dos produtos.
    /// </summary>
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// codEmpresas is the list of companies that every sub-query below is limited to. It may be
        /// replaced before use, so the caller's list is not always the one applied.
        /// </summary>
        public IQueryable<Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel> Query(List<int> codEmpresas)
        {
            // FormulaQuery is called with an empty string ahead of every read of _tipoEstoque and
            // _mvFormulaEstoqueDisponivel below, so anything it sets on those fields is already in
            // place when the source checks run.
            FormulaQuery("");

            // Starts as null and is handed by ref to AdicionaQuery, which folds each added
            // sub-query into it. If none of the checks below adds a sub-query, query is still null
            // when it is grouped. Queryable.GroupBy then throws ArgumentNullException.
            IQueryable<Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel> query = null;

            // The configured company list takes over only when it is non-empty and both
            // _desconsiderarEmpresasConfiguradorGeral and _considerarEmpresasUsuario are false. In
            // that case the caller's codEmpresas is discarded. For example, a setting of "1,3"
            // gives [1, 3]. int.Parse allows spaces around each number, so "1, 3" gives the same
            // list. An empty piece such as the one left by "1,3," makes int.Parse throw
            // FormatException.
            if (!string.IsNullOrEmpty(db.ConfGeral.EmpresasEstoqueDisponivel) && !_desconsiderarEmpresasConfiguradorGeral && !_considerarEmpresasUsuario)
                codEmpresas = Array.ConvertAll(db.ConfGeral.EmpresasEstoqueDisponivel.Split(','), int.Parse).ToList();

            // Physical stock is included only when at least one stock type is listed in
            // _tipoEstoque. Every other source is included only when its operator string in
            // _mvFormulaEstoqueDisponivel is non-empty. An empty operator leaves that source out
            // of the query entirely, so its column contributes nothing to any group.
            if (_tipoEstoque.Count > 0)
                AdicionaQuery(ref query, QueryEstoque(codEmpresas, _tipoEstoque));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.OrdensServicosOperador))
                AdicionaQuery(ref query, QueryOrdensServicos(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PreVendaOperador))
                AdicionaQuery(ref query, QueryPreVendas(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PedidosVendaOperador))
                AdicionaQuery(ref query, QueryPedidosVenda(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.PedidosCompraOperador))
                AdicionaQuery(ref query, QueryPedidosCompra(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador))
                AdicionaQuery(ref query, QueryVendaFutura(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador))
                AdicionaQuery(ref query, QueryCompraFutura(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.ProducaoOperador))
                AdicionaQuery(ref query, QueryProducao(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.ProducoesOperador))
                AdicionaQuery(ref query, QueryProducoes(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.ProducoesComponentesOperador))
                AdicionaQuery(ref query, QueryProducoesComponentes(codEmpresas));
            if (!string.IsNullOrEmpty(_mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador))
                AdicionaQuery(ref query, QueryProducoesSementesEtapas(codEmpresas));

            // The grouping key holds product, company and lot/grid together with every operator
            // field. Rows for the same product, company and lot fall into separate groups when
            // their operator strings differ. For example, one row with OperadorPedidosVenda "-"
            // and one with "+" give two output rows instead of one.
            var queryR = from b in query
                         group b by new
                         {
                             // Operators are kept in the key so that they can be read back through
                             // g.Key in the projection and in the Saldo sign tests, which apply
                             // one operator to each group.
                             b.CodProdutos,
                             b.CodEmpresas,
                             b.LoteGrade,
                             b.OperadorEstoqueAtual1,
                             b.OperadorEstoqueAtual2,
                             b.OperadorEstoqueAtual3,
                             b.OperadorEstoqueAtual4,
                             b.OperadorEstoqueAtual5,
                             b.OperadorEstoqueAtual6,
                             b.OperadorEstoqueAtual7,
                             b.OperadorEstoqueAtual8,
                             b.OperadorEstoqueAtual9,
                             b.OperadorEstoqueAtual10,
                             b.OperadorEstoqueAtual11,
                             b.OperadorEstoqueAtual12,
                             b.OperadorEstoqueAtual13,
                             b.OperadorEstoqueAtual14,
                             b.OperadorEstoqueAtual15,
                             b.OperadorOrdensServicos,
                             b.OperadorPreVenda,
                             b.OperadorPedidosCompra,
                             b.OperadorPedidosVenda,
                             b.OperadorVendaEntregaFutura,
                             b.OperadorCompraEntregaFutura,
                             b.OperadorProducao,
                             b.OperadorProducoes,
                             b.OperadorProducoesComponentes,
                             b.OperadorProducoesSementesEtapas
                         } into g
                         select new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades.EstoqueDisponivel
                         {
                             // Each quantity column is the group's sum of that column. The code
                             // fields for service orders, pre-sales and order items are set to 0,
                             // because a group can merge rows that carry different codes. Saldo
                             // adds each summed column when its operator equals "+" and subtracts
                             // it for any other operator string. PreVenda, PedidosCompra and
                             // PedidosVenda are replaced by 0 when their matching _naoConsiderar
                             // flag is true, whatever their operator. Example: EstoqueAtual1 sums
                             // to 10 with "+", PedidosVenda sums to 4 with "-", and every other
                             // sum is 0. Saldo is then 10 - 4 = 6, or 10 when
                             // _naoConsiderarPedidosVendasNoDisponivel is true.
                             CodProdutos = g.Key.CodProdutos,
                             CodEmpresas = g.Key.CodEmpresas,
                             LoteGrade = g.Key.LoteGrade,
                             EstoqueAtual1 = g.Sum(x => x.EstoqueAtual1),
                             OperadorEstoqueAtual1 = g.Key.OperadorEstoqueAtual1,
                             EstoqueAtual2 = g.Sum(x => x.EstoqueAtual2),
                             OperadorEstoqueAtual2 = g.Key.OperadorEstoqueAtual2,
                             EstoqueAtual3 = g.Sum(x => x.EstoqueAtual3),
                             OperadorEstoqueAtual3 = g.Key.OperadorEstoqueAtual3,
                             EstoqueAtual4 = g.Sum(x => x.EstoqueAtual4),
                             OperadorEstoqueAtual4 = g.Key.OperadorEstoqueAtual4,
                             EstoqueAtual5 = g.Sum(x => x.EstoqueAtual5),
                             OperadorEstoqueAtual5 = g.Key.OperadorEstoqueAtual5,
                             EstoqueAtual6 = g.Sum(x => x.EstoqueAtual6),
                             OperadorEstoqueAtual6 = g.Key.OperadorEstoqueAtual6,
                             EstoqueAtual7 = g.Sum(x => x.EstoqueAtual7),
                             OperadorEstoqueAtual7 = g.Key.OperadorEstoqueAtual7,
                             EstoqueAtual8 = g.Sum(x => x.EstoqueAtual8),
                             OperadorEstoqueAtual8 = g.Key.OperadorEstoqueAtual8,
                             EstoqueAtual9 = g.Sum(x => x.EstoqueAtual9),
                             OperadorEstoqueAtual9 = g.Key.OperadorEstoqueAtual9,
                             EstoqueAtual10 = g.Sum(x => x.EstoqueAtual10),
                             OperadorEstoqueAtual10 = g.Key.OperadorEstoqueAtual10,
                             EstoqueAtual11 = g.Sum(x => x.EstoqueAtual11),
                             OperadorEstoqueAtual11 = g.Key.OperadorEstoqueAtual11,
                             EstoqueAtual12 = g.Sum(x => x.EstoqueAtual12),
                             OperadorEstoqueAtual12 = g.Key.OperadorEstoqueAtual12,
                             EstoqueAtual13 = g.Sum(x => x.EstoqueAtual13),
                             OperadorEstoqueAtual13 = g.Key.OperadorEstoqueAtual13,
                             EstoqueAtual14 = g.Sum(x => x.EstoqueAtual14),
                             OperadorEstoqueAtual14 = g.Key.OperadorEstoqueAtual14,
                             EstoqueAtual15 = g.Sum(x => x.EstoqueAtual15),
                             OperadorEstoqueAtual15 = g.Key.OperadorEstoqueAtual15,
                             CodOrdensServicosNew = 0,
                             OrdensServicos = g.Sum(x => x.OrdensServicos),
                             OperadorOrdensServicos = g.Key.OperadorOrdensServicos,
                             CodPreVenda = 0,
                             PreVenda = g.Sum(x => x.PreVenda),
                             OperadorPreVenda = g.Key.OperadorPreVenda,
                             CodPedidosItensCompra = 0,
                             PedidosCompra = g.Sum(x => x.PedidosCompra),
                             OperadorPedidosCompra = g.Key.OperadorPedidosCompra,
                             CodPedidosItensVenda = 0,
                             PedidosVenda = g.Sum(x => x.PedidosVenda),
                             OperadorPedidosVenda = g.Key.OperadorPedidosVenda,
                             VendaEntregaFutura = g.Sum(x => x.VendaEntregaFutura),
                             OperadorVendaEntregaFutura = g.Key.OperadorVendaEntregaFutura,
                             CompraEntregaFutura = g.Sum(x => x.CompraEntregaFutura),
                             OperadorCompraEntregaFutura = g.Key.OperadorCompraEntregaFutura,
                             Producao = g.Sum(x => x.Producao),
                             OperadorProducao = g.Key.OperadorProducao,
                             Producoes = g.Sum(x => x.Producoes),
                             OperadorProducoes = g.Key.OperadorProducoes,
                             ProducoesComponentes = g.Sum(x => x.ProducoesComponentes),
                             OperadorProducoesComponentes = g.Key.OperadorProducoesComponentes,
                             ProducoesSementesEtapas = g.Sum(x => x.ProducoesSementesEtapas),
                             OperadorProducoesSementesEtapas = g.Key.OperadorProducoesSementesEtapas,
                             Saldo = (g.Key.OperadorEstoqueAtual1.Equals("+") ? g.Sum(x => x.EstoqueAtual1) : g.Sum(x => x.EstoqueAtual1) * -1) +
                                     (g.Key.OperadorEstoqueAtual2.Equals("+") ? g.Sum(x => x.EstoqueAtual2) : g.Sum(x => x.EstoqueAtual2) * -1) +
                                     (g.Key.OperadorEstoqueAtual3.Equals("+") ? g.Sum(x => x.EstoqueAtual3) : g.Sum(x => x.EstoqueAtual3) * -1) +
                                     (g.Key.OperadorEstoqueAtual4.Equals("+") ? g.Sum(x => x.EstoqueAtual4) : g.Sum(x => x.EstoqueAtual4) * -1) +
                                     (g.Key.OperadorEstoqueAtual5.Equals("+") ? g.Sum(x => x.EstoqueAtual5) : g.Sum(x => x.EstoqueAtual5) * -1) +
                                     (g.Key.OperadorEstoqueAtual6.Equals("+") ? g.Sum(x => x.EstoqueAtual6) : g.Sum(x => x.EstoqueAtual6) * -1) +
                                     (g.Key.OperadorEstoqueAtual7.Equals("+") ? g.Sum(x => x.EstoqueAtual7) : g.Sum(x => x.EstoqueAtual7) * -1) +
                                     (g.Key.OperadorEstoqueAtual8.Equals("+") ? g.Sum(x => x.EstoqueAtual8) : g.Sum(x => x.EstoqueAtual8) * -1) +
                                     (g.Key.OperadorEstoqueAtual9.Equals("+") ? g.Sum(x => x.EstoqueAtual9) : g.Sum(x => x.EstoqueAtual9) * -1) +
                                     (g.Key.OperadorEstoqueAtual10.Equals("+") ? g.Sum(x => x.EstoqueAtual10) : g.Sum(x => x.EstoqueAtual10) * -1) +
                                     (g.Key.OperadorEstoqueAtual11.Equals("+") ? g.Sum(x => x.EstoqueAtual11) : g.Sum(x => x.EstoqueAtual11) * -1) +
                                     (g.Key.OperadorEstoqueAtual12.Equals("+") ? g.Sum(x => x.EstoqueAtual12) : g.Sum(x => x.EstoqueAtual12) * -1) +
                                     (g.Key.OperadorEstoqueAtual13.Equals("+") ? g.Sum(x => x.EstoqueAtual13) : g.Sum(x => x.EstoqueAtual13) * -1) +
                                     (g.Key.OperadorEstoqueAtual14.Equals("+") ? g.Sum(x => x.EstoqueAtual14) : g.Sum(x => x.EstoqueAtual14) * -1) +
                                     (g.Key.OperadorEstoqueAtual15.Equals("+") ? g.Sum(x => x.EstoqueAtual15) : g.Sum(x => x.EstoqueAtual15) * -1) +
                                     (g.Key.OperadorOrdensServicos.Equals("+") ? g.Sum(x => x.OrdensServicos) : g.Sum(x => x.OrdensServicos) * -1) +
                                     (_naoConsiderarPrevendasNoDisponivel == false ? (g.Key.OperadorPreVenda.Equals("+") ? g.Sum(x => x.PreVenda) : g.Sum(x => x.PreVenda) * -1) : 0) +
                                     (_naoConsiderarPedidosComprasNoDisponivel == false ? (g.Key.OperadorPedidosCompra.Equals("+") ? g.Sum(x => x.PedidosCompra) : g.Sum(x => x.PedidosCompra) * -1) : 0) +
                                     (_naoConsiderarPedidosVendasNoDisponivel == false ? (g.Key.OperadorPedidosVenda.Equals("+") ? g.Sum(x => x.PedidosVenda) : g.Sum(x => x.PedidosVenda) * -1) : 0) +
                                     (g.Key.OperadorVendaEntregaFutura.Equals("+") ? g.Sum(x => x.VendaEntregaFutura) : g.Sum(x => x.VendaEntregaFutura) * -1) +
                                     (g.Key.OperadorCompraEntregaFutura.Equals("+") ? g.Sum(x => x.CompraEntregaFutura) : g.Sum(x => x.CompraEntregaFutura) * -1) +
                                     (g.Key.OperadorProducao.Equals("+") ? g.Sum(x => x.Producao) : g.Sum(x => x.Producao) * -1) +
                                     (g.Key.OperadorProducoes.Equals("+") ? g.Sum(x => x.Producoes) : g.Sum(x => x.Producoes) * -1) +
                                     (g.Key.OperadorProducoesComponentes.Equals("+") ? g.Sum(x => x.ProducoesComponentes) : g.Sum(x => x.ProducoesComponentes) * -1) +
                                     (g.Key.OperadorProducoesSementesEtapas.Equals("+") ? g.Sum(x => x.ProducoesSementesEtapas) : g.Sum(x => x.ProducoesSementesEtapas) * -1)
                         };

            // The grouped query is returned unexecuted. Filters or projections that the caller
            // adds are composed onto it before it runs.
            return queryR;
        }
    }
}

using System.Collections.Generic;
using System.Linq;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// An empty codEmpresas list yields no rows, since Contains then matches nothing.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryCompraFutura(List<int> codEmpresas)
        {
            // Only CompraEntregaFutura carries a real quantity; every other stock column is zero
            // so that, when these rows are merged with the other sources, this row adds to the
            // balance only through the pending future-delivery purchase.
            var query1 = from vf in db.VIEW_EstoqueDisponivelSaldoCompraEntregaFutura
                         where codEmpresas.Contains(vf.CodEmpresas)
                         select new Entidades.EstoqueDisponivel() { CodProdutos = vf.CodProdutos, CodEmpresas = vf.CodEmpresas, LoteGrade = string.Empty, EstoqueAtual1 = 0, OperadorEstoqueAtual1 = OperadorTipoEstoque1, EstoqueAtual2 = 0, OperadorEstoqueAtual2 = OperadorTipoEstoque2, EstoqueAtual3 = 0, OperadorEstoqueAtual3 = OperadorTipoEstoque3, EstoqueAtual4 = 0, OperadorEstoqueAtual4 = OperadorTipoEstoque4, EstoqueAtual5 = 0, OperadorEstoqueAtual5 = OperadorTipoEstoque5, EstoqueAtual6 = 0, OperadorEstoqueAtual6 = OperadorTipoEstoque6, EstoqueAtual7 = 0, OperadorEstoqueAtual7 = OperadorTipoEstoque7, EstoqueAtual8 = 0, OperadorEstoqueAtual8 = OperadorTipoEstoque8, EstoqueAtual9 = 0, OperadorEstoqueAtual9 = OperadorTipoEstoque9, EstoqueAtual10 = 0, OperadorEstoqueAtual10 = OperadorTipoEstoque10, EstoqueAtual11 = 0, OperadorEstoqueAtual11 = OperadorTipoEstoque11, EstoqueAtual12 = 0, OperadorEstoqueAtual12 = OperadorTipoEstoque12, EstoqueAtual13 = 0, OperadorEstoqueAtual13 = OperadorTipoEstoque13, EstoqueAtual14 = 0, OperadorEstoqueAtual14 = OperadorTipoEstoque14, EstoqueAtual15 = 0, OperadorEstoqueAtual15 = OperadorTipoEstoque15, CodOrdensServicosNew = 0, OrdensServicos = 0, OperadorOrdensServicos = OperadorOrdensServicos, CodPreVenda = 0, PreVenda = 0, OperadorPreVenda = OperadorPreVenda, CodPedidosItensCompra = 0, PedidosCompra = 0, OperadorPedidosCompra = OperadorPedidosCompra, CodPedidosItensVenda = 0, PedidosVenda = 0, OperadorPedidosVenda = OperadorPedidosVenda, VendaEntregaFutura = 0, OperadorVendaEntregaFutura = OperadorVendaEntregaFutura, CompraEntregaFutura = vf.Quantidade, OperadorCompraEntregaFutura = OperadorCompraEntregaFutura, Producao = 0, OperadorProducao = OperadorProducao, Producoes = 0, OperadorProducoes = OperadorProducoes, ProducoesComponentes = 0, OperadorProducoesComponentes = OperadorProducoesComponentes, ProducoesSementesEtapas = 0, OperadorProducoesSementesEtapas = OperadorProducoesSementesEtapas, Saldo = 0 
                         };
            // Nothing is read from the database here; the query stays deferred and executes only
            // when the caller enumerates it, so it can still be combined with other sources there.
            return query1;
        }
    }
}

using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Entidades = Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        #region Venda Futura
        /// <summary>
        /// Builds one row per future-delivery sale balance for the given companies, shaped like
        /// every other stock source so the rows can be combined into a single available-stock
        /// result. Only VendaEntregaFutura carries a value; every other quantity is zero, so this
        /// source adds nothing to them when rows are summed. Each operator is still filled in so
        /// that every row keeps the same operator for a given quantity, whatever source it came
        /// from. An empty codEmpresas list yields no rows.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryVendaFutura(List<int> codEmpresas)
        {
            // The query stays deferred, so the company filter and the projection are translated by
            // Entity Framework and run only when the caller enumerates it. The view has no lot or
            // grade, so LoteGrade is set to an empty string instead of null, which lets these rows
            // group with others on the same key. Saldo starts at zero and is left for the caller
            // to compute.
            return db.VIEW_EstoqueDisponivelSaldoVendaEntregaFutura
                .Where(vf => codEmpresas.Contains(vf.CodEmpresas))
                .Select(vf => new Entidades.EstoqueDisponivel()
                {
                    CodProdutos = vf.CodProdutos,
                    CodEmpresas = vf.CodEmpresas,
                    LoteGrade = string.Empty,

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

                    CodPedidosItensVenda = 0,
                    PedidosVenda = 0,
                    OperadorPedidosVenda = OperadorPedidosVenda,

                    VendaEntregaFutura = vf.Quantidade,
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
        #endregion
    }
}

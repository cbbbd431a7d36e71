/*
 * Builds a deferred query that turns production records into stock-availability rows for a set of
 * companies, leaving out those with status code 2. Each row carries the product, the company and a
 * quantity in the Producao field. Every other quantity field, including Saldo, is zero, and every
 * operator field is copied from this instance. The ConsultaPorLoteGrade setting chooses the row
 * shape. When it is off, each production record gives one row with an empty LoteGrade. When it is
 * on, each lot gives its own row, and a record with no lots still gives one row.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Parametros;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Returns an IQueryable, not results, so nothing reaches the database until the caller
        /// enumerates it. codEmpresas is the list of company codes to keep. If the list is empty,
        /// Contains matches nothing and the query gives no rows.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryProducao(List<int> codEmpresas)
        {
            // Set by exactly one branch of the if below, so it is always assigned before the
            // return.
            IQueryable<Entidades.EstoqueDisponivel> _queryProducao;

            // ConsultaPorLoteGrade picks the row shape. When it is false, production is totalled
            // per product and company with no lot breakdown. When it is true, it is broken down
            // per lot through TAB_ProducaoLote.
            if (!this.ConsultaPorLoteGrade)
            {
                // Runs when ConsultaPorLoteGrade is off and gives one row per production record. A
                // null CodEmpresas is turned into 0 before the Contains test, so such records are
                // kept only if codEmpresas holds 0. A null CodProdutoPronto becomes product 0 in
                // the same way. Producao takes QuantidadeProdutoPronto, or 0 when it is null; for
                // example, a record with quantity 100 gives Producao = 100. LoteGrade is
                // String.Empty so these rows have the same shape as the lot rows from the other
                // branch. The EstoqueAtual, pedido, pre-venda, ordem de serviço and entrega futura
                // fields are set to zero so that each row adds only production to the balance.
                // Each Operador field is still copied from the instance's settings.
                _queryProducao = db.TAB_Producao.Where(p => codEmpresas.Contains(p.CodEmpresas ?? 0) && p.CodProducaoStatus != 2)
                                    .Select(p => new Entidades.EstoqueDisponivel
                                                            {
                                                                CodProdutos = p.CodProdutoPronto ?? 0,
                                                                CodEmpresas = p.CodEmpresas ?? 0,
                                                                LoteGrade = String.Empty,

                                                                EstoqueAtual1 = 0,
                                                                OperadorEstoqueAtual1 = this.OperadorTipoEstoque1,

                                                                EstoqueAtual2 = 0,
                                                                OperadorEstoqueAtual2 = this.OperadorTipoEstoque2,

                                                                EstoqueAtual3 = 0,
                                                                OperadorEstoqueAtual3 = this.OperadorTipoEstoque3,

                                                                EstoqueAtual4 = 0,
                                                                OperadorEstoqueAtual4 = this.OperadorTipoEstoque4,

                                                                EstoqueAtual5 = 0,
                                                                OperadorEstoqueAtual5 = this.OperadorTipoEstoque5,

                                                                EstoqueAtual6 = 0,
                                                                OperadorEstoqueAtual6 = this.OperadorTipoEstoque6,

                                                                EstoqueAtual7 = 0,
                                                                OperadorEstoqueAtual7 = this.OperadorTipoEstoque7,

                                                                EstoqueAtual8 = 0,
                                                                OperadorEstoqueAtual8 = this.OperadorTipoEstoque8,

                                                                EstoqueAtual9 = 0,
                                                                OperadorEstoqueAtual9 = this.OperadorTipoEstoque9,

                                                                EstoqueAtual10 = 0,
                                                                OperadorEstoqueAtual10 = this.OperadorTipoEstoque10,

                                                                EstoqueAtual11 = 0,
                                                                OperadorEstoqueAtual11 = this.OperadorTipoEstoque11,

                                                                EstoqueAtual12 = 0,
                                                                OperadorEstoqueAtual12 = this.OperadorTipoEstoque12,

                                                                EstoqueAtual13 = 0,
                                                                OperadorEstoqueAtual13 = this.OperadorTipoEstoque13,

                                                                EstoqueAtual14 = 0,
                                                                OperadorEstoqueAtual14 = this.OperadorTipoEstoque14,

                                                                EstoqueAtual15 = 0,
                                                                OperadorEstoqueAtual15 = this.OperadorTipoEstoque15,

                                                                CodOrdensServicosNew = 0,
                                                                OrdensServicos = 0,
                                                                OperadorOrdensServicos = this.OperadorOrdensServicos,

                                                                CodPreVenda = 0,
                                                                PreVenda = 0,
                                                                OperadorPreVenda = this.OperadorPreVenda,

                                                                CodPedidosItensCompra = 0,
                                                                PedidosCompra = 0,
                                                                OperadorPedidosCompra = this.OperadorPedidosCompra,

                                                                CodPedidosItensVenda = 0,
                                                                PedidosVenda = 0,
                                                                OperadorPedidosVenda = this.OperadorPedidosVenda,

                                                                VendaEntregaFutura = 0,
                                                                OperadorVendaEntregaFutura = this.OperadorVendaEntregaFutura,

                                                                CompraEntregaFutura = 0,
                                                                OperadorCompraEntregaFutura = this.OperadorCompraEntregaFutura,

                                                                Producao = p.QuantidadeProdutoPronto ?? 0,
                                                                OperadorProducao = this.OperadorProducao,

                                                                Producoes = 0,
                                                                OperadorProducoes = this.OperadorProducoes,

                                                                ProducoesComponentes = 0,
                                                                OperadorProducoesComponentes = this.OperadorProducoesComponentes,

                                                                ProducoesSementesEtapas = 0,
                                                                OperadorProducoesSementesEtapas = this.OperadorProducoesSementesEtapas,

                                                                Saldo = 0
                                                            });
            }
            else
            {
                // Runs when ConsultaPorLoteGrade is on. SelectMany over a correlated Where with
                // DefaultIfEmpty acts as a left outer join from each production record to its
                // lots, matched on x.CodProducao == p.Cod. A record with two lots gives two rows,
                // and a record with no lots gives one row whose lot side is empty. The company and
                // status filter comes after the join and tests only the production side, so it
                // works the same way as in the other branch. LoteGrade is the lot's Lote, or ""
                // when there is no lot or the lot name is null. Producao uses the lot's own
                // Quantidade when that value is present and otherwise falls back to the record's
                // QuantidadeProdutoPronto, or 0. For example, take a record with quantity 100 and
                // lots L1 = 60 and L2 = 40: it gives rows (L1, 60) and (L2, 40). The same record
                // with no lots gives ("", 100). If a lot row has a null Quantidade, that row takes
                // the full 100 of its production record. All the other quantity fields are zero,
                // as in the first branch.
                _queryProducao = db.TAB_Producao.SelectMany(  p => db.TAB_ProducaoLote.Where(x => x.CodProducao == p.Cod).DefaultIfEmpty()
                                                            , (p, lt) => new { p,lt })
                                                            .Where(h0 => codEmpresas.Contains(h0.p.CodEmpresas ?? 0) && h0.p.CodProducaoStatus != 2)
                                                            .Select(h0 => new Entidades.EstoqueDisponivel
                                                            {
                                                                CodProdutos = h0.p.CodProdutoPronto ?? 0,
                                                                CodEmpresas = h0.p.CodEmpresas ?? 0,
                                                                LoteGrade = h0.lt.Lote ?? "",

                                                                EstoqueAtual1 = 0,
                                                                OperadorEstoqueAtual1 = this.OperadorTipoEstoque1,

                                                                EstoqueAtual2 = 0,
                                                                OperadorEstoqueAtual2 = this.OperadorTipoEstoque2,

                                                                EstoqueAtual3 = 0,
                                                                OperadorEstoqueAtual3 = this.OperadorTipoEstoque3,

                                                                EstoqueAtual4 = 0,
                                                                OperadorEstoqueAtual4 = this.OperadorTipoEstoque4,

                                                                EstoqueAtual5 = 0,
                                                                OperadorEstoqueAtual5 = this.OperadorTipoEstoque5,

                                                                EstoqueAtual6 = 0,
                                                                OperadorEstoqueAtual6 = this.OperadorTipoEstoque6,

                                                                EstoqueAtual7 = 0,
                                                                OperadorEstoqueAtual7 = this.OperadorTipoEstoque7,

                                                                EstoqueAtual8 = 0,
                                                                OperadorEstoqueAtual8 = this.OperadorTipoEstoque8,

                                                                EstoqueAtual9 = 0,
                                                                OperadorEstoqueAtual9 = this.OperadorTipoEstoque9,

                                                                EstoqueAtual10 = 0,
                                                                OperadorEstoqueAtual10 = this.OperadorTipoEstoque10,

                                                                EstoqueAtual11 = 0,
                                                                OperadorEstoqueAtual11 = this.OperadorTipoEstoque11,

                                                                EstoqueAtual12 = 0,
                                                                OperadorEstoqueAtual12 = this.OperadorTipoEstoque12,

                                                                EstoqueAtual13 = 0,
                                                                OperadorEstoqueAtual13 = this.OperadorTipoEstoque13,

                                                                EstoqueAtual14 = 0,
                                                                OperadorEstoqueAtual14 = this.OperadorTipoEstoque14,

                                                                EstoqueAtual15 = 0,
                                                                OperadorEstoqueAtual15 = this.OperadorTipoEstoque15,

                                                                CodOrdensServicosNew = 0,
                                                                OrdensServicos = 0,
                                                                OperadorOrdensServicos = this.OperadorOrdensServicos,

                                                                CodPreVenda = 0,
                                                                PreVenda = 0,
                                                                OperadorPreVenda = this.OperadorPreVenda,

                                                                CodPedidosItensCompra = 0,
                                                                PedidosCompra = 0,
                                                                OperadorPedidosCompra = this.OperadorPedidosCompra,

                                                                CodPedidosItensVenda = 0,
                                                                PedidosVenda = 0,
                                                                OperadorPedidosVenda = this.OperadorPedidosVenda,

                                                                VendaEntregaFutura = 0,
                                                                OperadorVendaEntregaFutura = this.OperadorVendaEntregaFutura,

                                                                CompraEntregaFutura = 0,
                                                                OperadorCompraEntregaFutura = this.OperadorCompraEntregaFutura,

                                                                Producao = (h0.lt.Quantidade == null ? (h0.p.QuantidadeProdutoPronto ?? 0) : (h0.lt.Quantidade ?? 0M)),
                                                                OperadorProducao = this.OperadorProducao,

                                                                Producoes = 0,
                                                                OperadorProducoes = this.OperadorProducoes,

                                                                ProducoesComponentes = 0,
                                                                OperadorProducoesComponentes = this.OperadorProducoesComponentes,

                                                                ProducoesSementesEtapas = 0,
                                                                OperadorProducoesSementesEtapas = this.OperadorProducoesSementesEtapas,

                                                                Saldo = 0
                                                            });
            }

            // The query is returned without running it, so the caller can add more query operators
            // before the single database round trip that happens when the result is enumerated.
            return _queryProducao;
        }
    }
}

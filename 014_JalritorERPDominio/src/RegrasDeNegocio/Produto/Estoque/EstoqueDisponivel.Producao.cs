/*
 * Builds the production part of the available-stock query: each non-cancelled production record of
 * the given companies becomes an EstoqueDisponivel row in which only the Producao quantity is
 * filled and every other quantity column, and Saldo, is zero. Each row also carries the operator
 * for every column, read from _mvFormulaEstoqueDisponivel, so the production figure can later be
 * combined with the rows from other sources that use the same shape. The ConsultaPorLoteGrade
 * setting decides whether rows are per production or per production lot. The result is an
 * IQueryable, so the database work happens only when the caller enumerates or further composes it.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Returns a deferred query over TAB_Producao, filtered to codEmpresas and to any status
        /// other than ProducaoStatus.Cancelada; nothing runs against the database here. A null
        /// CodEmpresas or CodProdutoPronto is projected as 0, so passing company 0 in codEmpresas
        /// also brings in productions whose company is null. An empty codEmpresas list matches no
        /// rows. Every column other than the production quantity is projected as a literal 0, and
        /// the entity's full shape is kept so the rows line up with those from other sources.
        /// </summary>
        private IQueryable<Entidades.EstoqueDisponivel> QueryProducao(List<int> codEmpresas)
        {
            // Without lot/grade detail, there is one row per production and LoteGrade is empty;
            // with it, the lot table is joined so a production can yield several rows, one per
            // lot.
            if (!ConsultaPorLoteGrade)
            {
                // Example: a non-cancelled production of product 7 in company 1 with
                // QuantidadeProdutoPronto 50 yields one row with CodProdutos 7, CodEmpresas 1,
                // LoteGrade "" and Producao 50, with all other quantities 0. A null
                // QuantidadeProdutoPronto gives Producao 0, and a production without a finished
                // product gets CodProdutos 0.
                return db.TAB_Producao //Obrigatório por lote/grade e opcional sem, pois pode ter lote sem sair entrada na raiz
                .Where(p => codEmpresas.Contains(p.CodEmpresas ?? 0) && p.CodProducaoStatus != (int)ProducaoStatus.Cancelada)
                .Select(p => new Entidades.EstoqueDisponivel
                {
                    CodProdutos = p.CodProdutoPronto ?? 0,
                    CodEmpresas = p.CodEmpresas ?? 0,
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
                    VendaEntregaFutura = 0,
                    OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                    CompraEntregaFutura = 0,
                    OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                    Producao = p.QuantidadeProdutoPronto ?? 0,
                    OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                    Producoes = 0,
                    OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                    ProducoesComponentes = 0,
                    OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                    ProducoesSementesEtapas = 0,
                    OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                    Saldo = 0
                }
                );
            }
            else
            {
                //Forma conhecida de left join no EntityFramework
                return from p in db.TAB_Producao
                       from lt in db.TAB_ProducaoLote.Where(x => x.CodProducao == p.Cod).DefaultIfEmpty()
                       where codEmpresas.Contains(p.CodEmpresas ?? 0) && p.CodProducaoStatus != (int)ProducaoStatus.Cancelada
                       select new Entidades.EstoqueDisponivel
                       {
                           // DefaultIfEmpty keeps productions that have no TAB_ProducaoLote rows,
                           // with lt then null. Such productions produce one row with LoteGrade ""
                           // and the production's own QuantidadeProdutoPronto, matching the
                           // non-lot branch. When lots exist, each lot gives its own row with its
                           // Lote and Quantidade. A lot whose Quantidade is null falls back to the
                           // whole production quantity. Example: a production of 100 split into
                           // lots A=60 and B=40 gives rows (A, 60) and (B, 40), while a production
                           // of 100 with no lots gives a single row ("", 100).
                           CodProdutos = p.CodProdutoPronto ?? 0,
                           CodEmpresas = p.CodEmpresas ?? 0,
                           LoteGrade = lt.Lote ?? "",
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
                           VendaEntregaFutura = 0,
                           OperadorVendaEntregaFutura = _mvFormulaEstoqueDisponivel.VendaEntregaFuturaOperador,
                           CompraEntregaFutura = 0,
                           OperadorCompraEntregaFutura = _mvFormulaEstoqueDisponivel.CompraEntregaFuturaOperador,
                           Producao = lt.Quantidade == null ? p.QuantidadeProdutoPronto ?? 0 : lt.Quantidade ?? 0m,
                           OperadorProducao = _mvFormulaEstoqueDisponivel.ProducaoOperador,
                           Producoes = 0,
                           OperadorProducoes = _mvFormulaEstoqueDisponivel.ProducoesOperador,
                           ProducoesComponentes = 0,
                           OperadorProducoesComponentes = _mvFormulaEstoqueDisponivel.ProducoesComponentesOperador,
                           ProducoesSementesEtapas = 0,
                           OperadorProducoesSementesEtapas = _mvFormulaEstoqueDisponivel.ProducoesSementesEtapasOperador,
                           Saldo = 0
                       };
            }
        }
    }
}

/*
 * Builds the database query that feeds the available-stock calculation: each stock record for the
 * chosen companies and stock types becomes one EstoqueDisponivel row. The row's current quantity
 * goes into the one EstoqueAtualN column that matches its stock type, so 15 typed columns sit side
 * by side. All pending-movement and balance figures start at zero. The type's other members supply
 * the db context, the ConsultaPorLoteGrade switch and the Operador* values that each row carries.
 * The result is an IQueryable, so nothing runs against the database until a caller enumerates or
 * composes it further.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Cliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using Jalritor.ERP.Dominio.Repositorio.Model;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Returns a deferred query of one row per view record; rows for the same product and
        /// company are not merged here. Both lists are matched with Contains. An empty codEmpresas
        /// or tipoEstoque list therefore gives a query with no rows, and a type code listed twice
        /// still matches each record only once.
        /// </summary>
        private IQueryable<Dominio.RegrasDeNegocio.Produto.Entidades.EstoqueDisponivel> QueryEstoque(List<int> codEmpresas,List<int> tipoEstoque)
        {
            // The flag selects the source view, and the two branches project identically except
            // for LoteGrade. When false, stock is read per product and company from
            // VIEW_ProdutosEstoque. When true, VIEW_ProdutosEstoqueLote is read instead, so the
            // same product can yield several rows, one per lot.
            if (!ConsultaPorLoteGrade)
            {
                // Filters on both company and stock type inside the query itself, so only matching
                // records leave the database.
                return from est in db.VIEW_ProdutosEstoque
                       where codEmpresas.Contains(est.CodEmpresas) && tipoEstoque.Contains(est.TipoEstoque)
                       select new Dominio.RegrasDeNegocio.Produto.Entidades.EstoqueDisponivel()
                       {
                           // The ternaries pivot a single stock-type value into its own column.
                           // For example, a record with TipoEstoque 3 and EstoqueAtual 12.5 yields
                           // EstoqueAtual3 = 12.5 and the other fourteen EstoqueAtual columns at
                           // 0. A type code that passes the filter but falls outside 1–15 produces
                           // a row whose stock columns are all zero. LoteGrade is empty in this
                           // branch because this view has no lot. Each Operador* field copies the
                           // instance's setting for that column onto every row, keeping the sign
                           // or rule with its quantity. Order-service, pre-sale, purchase, sale,
                           // future-delivery and production fields, their codes and Saldo are all
                           // set to zero. They act as placeholders here, so every row has the same
                           // full shape.
                           CodProdutos = est.CodProdutos,
                           CodEmpresas = est.CodEmpresas,
                           LoteGrade = String.Empty,
                           EstoqueAtual1 = est.TipoEstoque == 1 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual1 = OperadorTipoEstoque1,
                           EstoqueAtual2 = est.TipoEstoque == 2 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual2 = OperadorTipoEstoque2,
                           EstoqueAtual3 = est.TipoEstoque == 3 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual3 = OperadorTipoEstoque3,
                           EstoqueAtual4 = est.TipoEstoque == 4 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual4 = OperadorTipoEstoque4,
                           EstoqueAtual5 = est.TipoEstoque == 5 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual5 = OperadorTipoEstoque5,
                           EstoqueAtual6 = est.TipoEstoque == 6 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual6 = OperadorTipoEstoque6,
                           EstoqueAtual7 = est.TipoEstoque == 7 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual7 = OperadorTipoEstoque7,
                           EstoqueAtual8 = est.TipoEstoque == 8 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual8 = OperadorTipoEstoque8,
                           EstoqueAtual9 = est.TipoEstoque == 9 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual9 = OperadorTipoEstoque9,
                           EstoqueAtual10 = est.TipoEstoque == 10 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual10 = OperadorTipoEstoque10,
                           EstoqueAtual11 = est.TipoEstoque == 11 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual11 = OperadorTipoEstoque11,
                           EstoqueAtual12 = est.TipoEstoque == 12 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual12 = OperadorTipoEstoque12,
                           EstoqueAtual13 = est.TipoEstoque == 13 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual13 = OperadorTipoEstoque13,
                           EstoqueAtual14 = est.TipoEstoque == 14 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual14 = OperadorTipoEstoque14,
                           EstoqueAtual15 = est.TipoEstoque == 15 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual15 = OperadorTipoEstoque15,
                           CodOrdensServicosNew = 0,
                           OrdensServicos = 0.0000M,
                           OperadorOrdensServicos = OperadorOrdensServicos,
                           CodPreVenda = 0,
                           PreVenda = 0.0000M,
                           OperadorPreVenda = OperadorPreVenda,
                           CodPedidosItensCompra = 0,
                           PedidosCompra = 0.0000M,
                           OperadorPedidosCompra = OperadorPedidosCompra,
                           CodPedidosItensVenda = 0,
                           PedidosVenda = 0.0000M,
                           OperadorPedidosVenda = OperadorPedidosVenda,
                           VendaEntregaFutura = 0.0000M,
                           OperadorVendaEntregaFutura = OperadorVendaEntregaFutura,
                           CompraEntregaFutura = 0.0000M,
                           OperadorCompraEntregaFutura = OperadorCompraEntregaFutura,
                           Producao = 0.0000M,
                           OperadorProducao = OperadorProducao,
                           Producoes = 0.0000M,
                           OperadorProducoes = OperadorProducoes,
                           ProducoesComponentes = 0.0000M,
                           OperadorProducoesComponentes = OperadorProducoesComponentes,
                           ProducoesSementesEtapas = 0.0000M,
                           OperadorProducoesSementesEtapas = OperadorProducoesSementesEtapas,
                           Saldo = 0.0000M
                       };
            }
            else
            {
                // The lot-level view is filtered by the same company and stock-type rule as the
                // other branch. A product and company pair therefore returns one row per lot
                // record rather than one per stock record.
                return from est in db.VIEW_ProdutosEstoqueLote
                       where codEmpresas.Contains(est.CodEmpresas) && tipoEstoque.Contains(est.TipoEstoque)
                       select new Dominio.RegrasDeNegocio.Produto.Entidades.EstoqueDisponivel()
                       {
                           // The projection matches the non-lot branch field for field, except
                           // that LoteGrade takes the record's Lote value. Any change to the
                           // pivot, the operators or the zeroed movement fields has to be made in
                           // both branches, or the two modes will return differently shaped data.
                           CodProdutos = est.CodProdutos,
                           CodEmpresas = est.CodEmpresas,
                           LoteGrade = est.Lote,
                           EstoqueAtual1 = est.TipoEstoque == 1 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual1 = OperadorTipoEstoque1,
                           EstoqueAtual2 = est.TipoEstoque == 2 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual2 = OperadorTipoEstoque2,
                           EstoqueAtual3 = est.TipoEstoque == 3 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual3 = OperadorTipoEstoque3,
                           EstoqueAtual4 = est.TipoEstoque == 4 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual4 = OperadorTipoEstoque4,
                           EstoqueAtual5 = est.TipoEstoque == 5 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual5 = OperadorTipoEstoque5,
                           EstoqueAtual6 = est.TipoEstoque == 6 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual6 = OperadorTipoEstoque6,
                           EstoqueAtual7 = est.TipoEstoque == 7 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual7 = OperadorTipoEstoque7,
                           EstoqueAtual8 = est.TipoEstoque == 8 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual8 = OperadorTipoEstoque8,
                           EstoqueAtual9 = est.TipoEstoque == 9 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual9 = OperadorTipoEstoque9,
                           EstoqueAtual10 = est.TipoEstoque == 10 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual10 = OperadorTipoEstoque10,
                           EstoqueAtual11 = est.TipoEstoque == 11 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual11 = OperadorTipoEstoque11,
                           EstoqueAtual12 = est.TipoEstoque == 12 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual12 = OperadorTipoEstoque12,
                           EstoqueAtual13 = est.TipoEstoque == 13 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual13 = OperadorTipoEstoque13,
                           EstoqueAtual14 = est.TipoEstoque == 14 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual14 = OperadorTipoEstoque14,
                           EstoqueAtual15 = est.TipoEstoque == 15 ? est.EstoqueAtual : 0.0000M,
                           OperadorEstoqueAtual15 = OperadorTipoEstoque15,
                           CodOrdensServicosNew = 0,
                           OrdensServicos = 0.0000M,
                           OperadorOrdensServicos = OperadorOrdensServicos,
                           CodPreVenda = 0,
                           PreVenda = 0.0000M,
                           OperadorPreVenda = OperadorPreVenda,
                           CodPedidosItensCompra = 0,
                           PedidosCompra = 0.0000M,
                           OperadorPedidosCompra = OperadorPedidosCompra,
                           CodPedidosItensVenda = 0,
                           PedidosVenda = 0.0000M,
                           OperadorPedidosVenda = OperadorPedidosVenda,
                           VendaEntregaFutura = 0.0000M,
                           OperadorVendaEntregaFutura = OperadorVendaEntregaFutura,
                           CompraEntregaFutura = 0.0000M,
                           OperadorCompraEntregaFutura = OperadorCompraEntregaFutura,
                           Producao = 0.0000M,
                           OperadorProducao = OperadorProducao,
                           Producoes = 0.0000M,
                           OperadorProducoes = OperadorProducoes,
                           ProducoesComponentes = 0.0000M,
                           OperadorProducoesComponentes = OperadorProducoesComponentes,
                           ProducoesSementesEtapas = 0.0000M,
                           OperadorProducoesSementesEtapas = OperadorProducoesSementesEtapas,
                           Saldo = 0.0000M
                       };
            }
        }
    }
}

/*
 * Finds expeditions matching a filter and returns them enriched with their item data and totals.
 * The header filters are composed as one query on the expedition table. It runs with left joins to
 * the status, logistics-status and carrier descriptions and is materialised ordered by code. A
 * second query then loads every item of those expeditions, with product and order-item values. The
 * loop groups these items in memory per expedition to fill the code lists and totals.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using LinqKit;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao
{
    public class ConsultarExpedicao
    {

        /// <summary>
        /// Shared context used by every query in this class; entities from both queries come from
        /// this same instance.
        /// </summary>
        DataBaseEntities db = null;
        /// <summary>
        /// A caller can pass its own context to share a unit of work; otherwise the class creates
        /// one it keeps for its lifetime.
        /// </summary>
        public ConsultarExpedicao(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// The expeditions of the filter (companies, period by creation (TipoPeriodo 1 or unset)
        /// or departure date (2), status, logistics status, carrier, code, an order number they
        /// carry, employee, product/floor/phase/sub-phase of an item, part of the identification),
        /// by code, with the orders, products and places of their items and the items' totals:
        /// quantity, gross weight and cubage of the products, value at the order items' unit
        /// value.
        /// </summary>
        public IEnumerable<MV_Expedicao> CarregarDadosExpedicoes(FiltrosExpedicao filtros)
        {
            // Each filter below only adds a Where to this deferred query, so nothing reaches the
            // database until ToList at the end of the projection.
            var expedicoes = db.TAB_Expedicao.AsQueryable();

            // A null company code is compared as 0, so such expeditions match only when 0 is in
            // the list.
            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
                expedicoes = expedicoes.Where(e => filtros.CodEmpresas.Contains(e.CodEmpresas ?? 0));
            if (filtros.DataInicial != DateTime.MinValue)
            {
                DateTime inicio = filtros.DataInicial.Date;
                // TipoPeriodo 2 filters by departure date; any other value filters by creation
                // date.
                expedicoes = filtros.TipoPeriodo == 2 ? expedicoes.Where(e => e.DataSaida >= inicio) : expedicoes.Where(e => e.Data >= inicio);
            }
            if (filtros.DataFinal != DateTime.MinValue)
            {
                // The end bound is exclusive at midnight of the next day, so the whole final day
                // is included: a DataFinal of 10/03 14:00 becomes Data < 11/03 00:00.
                DateTime fim = filtros.DataFinal.Date.AddDays(1);
                expedicoes = filtros.TipoPeriodo == 2 ? expedicoes.Where(e => e.DataSaida < fim) : expedicoes.Where(e => e.Data < fim);
            }
            if (filtros.CodExpedicaoStatus > 0)
                expedicoes = expedicoes.Where(e => e.CodExpedicaoStatus == filtros.CodExpedicaoStatus);
            if (filtros.CodStatusLogistica.HasValue && filtros.CodStatusLogistica > 0)
                expedicoes = expedicoes.Where(e => e.CodPedidosStatusLogistica == filtros.CodStatusLogistica);
            if (filtros.CodTransportador > 0)
                expedicoes = expedicoes.Where(e => e.CodTransportador == filtros.CodTransportador);
            if (filtros.CodExpedicao > 0)
                expedicoes = expedicoes.Where(e => e.Cod == filtros.CodExpedicao);
            if (filtros.CodFuncionarios != null && filtros.CodFuncionarios.Count > 0)
                expedicoes = expedicoes.Where(e => filtros.CodFuncionarios.Contains(e.CodFuncionarios ?? 0));
            if (!string.IsNullOrWhiteSpace(filtros.Identificacao))
                expedicoes = expedicoes.Where(e => e.Identificacao.Contains(filtros.Identificacao));
            // Order number, product, floor, phase and sub-phase filters keep an expedition when at
            // least one of its items matches, via an EXISTS-style subquery.
            if (filtros.NumeroDocumento > 0)
                expedicoes = expedicoes.Where(e => db.TAB_ExpedicaoItens.Any(i => i.CodExpedicao == e.Cod && db.TAB_Pedidos.Any(p => p.Cod == i.CodPedidos && p.Numero == filtros.NumeroDocumento)));
            if (filtros.CodProduto > 0)
                expedicoes = expedicoes.Where(e => db.TAB_ExpedicaoItens.Any(i => i.CodExpedicao == e.Cod && i.CodProdutos == filtros.CodProduto));
            if (filtros.CodPavimento > 0)
                expedicoes = expedicoes.Where(e => db.TAB_ExpedicaoItens.Any(i => i.CodExpedicao == e.Cod && i.CodPavimento == filtros.CodPavimento));
            if (filtros.CodFase > 0)
                expedicoes = expedicoes.Where(e => db.TAB_ExpedicaoItens.Any(i => i.CodExpedicao == e.Cod && i.CodFase == filtros.CodFase));
            if (filtros.CodSubFase > 0)
                expedicoes = expedicoes.Where(e => db.TAB_ExpedicaoItens.Any(i => i.CodExpedicao == e.Cod && i.CodSubFase == filtros.CodSubFase));

            // Left joins keep expeditions that have no status, logistics-status or carrier row;
            // the matching description is then null.
            var lista = (from e in expedicoes
                         join st in db.TAB_ExpedicaoStatus on e.CodExpedicaoStatus equals (int?)st.Cod into status
                         from st in status.DefaultIfEmpty()
                         join sl in db.TAB_PedidosStatusLogistica on e.CodPedidosStatusLogistica equals (int?)sl.Cod into logisticas
                         from sl in logisticas.DefaultIfEmpty()
                         join tra in db.TAB_Clientes on e.CodTransportador equals (int?)tra.Cod into transportadores
                         from tra in transportadores.DefaultIfEmpty()
                         orderby e.Cod
                         select new MV_Expedicao
                         {
                             Cod = e.Cod,
                             Data = e.Data,
                             DataSaida = e.DataSaida,
                             CodStatus = e.CodExpedicaoStatus ?? 0,
                             Status = st.Descricao,
                             CodStatusLogistica = e.CodPedidosStatusLogistica,
                             StatusLogistica = sl.Descricao,
                             CodTransportador = e.CodTransportador,
                             Transportador = tra.Descricao,
                             Observacao = e.Observacao,
                             TipoExpedicao = e.TipoExpedicao,
                             CodEmpresas = e.CodEmpresas ?? 0,
                             CodFuncionarios = e.CodFuncionarios ?? 0,
                             Identificacao = e.Identificacao
                         }).ToList();

            // Codes of the already-filtered expeditions; items are fetched only for these, in one
            // query, instead of one query per expedition.
            var codigos = lista.Select(e => e.Cod).ToList();
            // The inner join on products drops items whose product row is missing, so they count
            // in no list or total.
            var itens = (from i in db.TAB_ExpedicaoItens
                         join prod in db.TAB_Produtos on i.CodProdutos equals prod.Cod
                         join it in db.TAB_PedidosItens on new { Pedido = (int?)i.CodPedidos, Item = i.ItemPedido ?? 0 } equals new { Pedido = it.CodPedidos, Item = it.Item } into pedidosItens
                         from it in pedidosItens.DefaultIfEmpty()
                         where codigos.Contains(i.CodExpedicao)
                         select new
                         {
                             i.CodExpedicao, i.CodPedidos, i.CodProdutos, i.CodPavimento, i.CodFase, i.CodSubFase,
                             Quantidade = i.Quantidade ?? 0,
                             PesoBruto = prod.PesoBruto ?? 0,
                             Cubagem = prod.Cubagem ?? 0,
                             ValorUnidade = it.ValorUnidade ?? 0
                         }).ToList();

            foreach (var expedicao in lista)
            {
                // Filtered in memory from the items already loaded; an expedition with no items
                // gets empty lists and zero totals.
                var daExpedicao = itens.Where(i => i.CodExpedicao == expedicao.Cod).ToList();
                expedicao.CodPedidos = daExpedicao.Select(i => i.CodPedidos).Distinct().ToList();
                expedicao.CodProdutos = daExpedicao.Select(i => i.CodProdutos).Distinct().ToList();
                expedicao.CodPavimentos = daExpedicao.Select(i => i.CodPavimento).Distinct().ToList();
                expedicao.CodFases = daExpedicao.Select(i => i.CodFase).Distinct().ToList();
                expedicao.CodSubFases = daExpedicao.Select(i => i.CodSubFase).Distinct().ToList();
                expedicao.QuantidadeTotal = daExpedicao.Sum(i => i.Quantidade);
                // Weight and cubage are per unit of product, so each item is multiplied by its
                // quantity: items of 3 × 2.5 and 2 × 4 give a PesoTotal of 15.5.
                expedicao.PesoTotal = daExpedicao.Sum(i => i.Quantidade * i.PesoBruto);
                expedicao.CubagemTotal = daExpedicao.Sum(i => i.Quantidade * i.Cubagem);
                expedicao.ValorTotal = daExpedicao.Sum(i => i.Quantidade * i.ValorUnidade);
            }
            return lista;
        }


    }
}

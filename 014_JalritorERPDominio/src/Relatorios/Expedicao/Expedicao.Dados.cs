/*
 * Builds the expedition printout lines from the db context in three steps. First it composes a
 * query of order items limited to the filter's orders. Then it chooses between expedition items
 * and plain order items, both feeding one row shape. Finally it joins product, brand, group,
 * client and carrier, and that query runs once at ToList. The rows are then mapped to
 * MV_ExpedicaoPedidosItens, summed per product when asked, and sorted by the filter's Ordem.
 */
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Relatorios.Expedicao.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Expedicao
{
    public partial class Expedicao
    {
        /// <summary>
        /// The lines to expedite: the items of the filter's expeditions (their quantity) when it
        /// names expeditions, else the items of its orders (the ordered quantity); each with the
        /// order item's balance (ordered less delivered), the product's reference, brand, group,
        /// sales unit, packages, gross weight and cubage for the quantity, the order's client,
        /// carrier and situation. Sorted by Ordem; a synthetic printout in product order sums the
        /// lines per product.
        /// </summary>
        private List<MV_ExpedicaoPedidosItens> GerarDadosExpedicoesPedidosItens(FiltrosExpedicaoPedidosItens filtros)
        {
            // Null lists become empty ones so Contains and Count work; an empty order list makes
            // every later query return no lines.
            var codPedidos = filtros.CodPedidos ?? new List<int>();
            // An empty expedition list selects the plain order path below.
            var codExpedicao = filtros.CodExpedicao ?? new List<int>();

            // Inner join, so an item whose order is missing or outside codPedidos is dropped; the
            // query is only composed here and not yet run.
            var itens = from it in db.TAB_PedidosItens
                        join ped in db.TAB_Pedidos on it.CodPedidos equals (int?)ped.Cod
                        where codPedidos.Contains(ped.Cod)
                        select new { it, ped };

            // The conditional needs both branches to yield the same member names and types in the
            // same order. On the expedition path an expedition item matches by order and item
            // number, with a null ItemPedido counting as item 0. Only items of the filtered orders
            // survive, because the join runs against itens. On the order path the expedition code
            // comes from the order and CodExpedicaoItens is 0.
            var linhas = codExpedicao.Count > 0
                ? (from ei in db.TAB_ExpedicaoItens
                   join x in itens on new { Pedido = ei.CodPedidos, Item = ei.ItemPedido ?? 0 } equals new { Pedido = x.ped.Cod, Item = x.it.Item }
                   where codExpedicao.Contains(ei.CodExpedicao)
                   select new { x.it, x.ped, CodExpedicao = ei.CodExpedicao, CodExpedicaoItens = ei.Cod, Quantidade = ei.Quantidade ?? 0 })
                : (from x in itens
                   select new { x.it, x.ped, CodExpedicao = x.ped.CodExpedicao ?? 0, CodExpedicaoItens = 0, Quantidade = x.it.Quantidade ?? 0 });

            // The product join is inner, so a line with no matching product is dropped. Brand,
            // group, client and carrier are left joins whose description stays null when missing,
            // and the carrier is looked up in the client table.
            var dados = (from l in linhas
                         join prod in db.TAB_Produtos on l.it.CodProdutos equals (int?)prod.Cod
                         join mar in db.TAB_ProdutosMarcas on prod.CodProdutosMarcas equals (int?)mar.Cod into marcas
                         from mar in marcas.DefaultIfEmpty()
                         join grp in db.TAB_ProdutosGrupos on prod.CodProdutosGrupos equals (int?)grp.Cod into grupos
                         from grp in grupos.DefaultIfEmpty()
                         join cli in db.TAB_Clientes on l.ped.CodClientes equals (int?)cli.Cod into clientes
                         from cli in clientes.DefaultIfEmpty()
                         join tra in db.TAB_Clientes on l.ped.CodTransportador equals (int?)tra.Cod into transportadores
                         from tra in transportadores.DefaultIfEmpty()
                         select new
                         {
                             // Saldo comes from the order item, not the line's quantity: ordered
                             // 10 and delivered 4 gives 6, even when the expedition ships 3.
                             prod.Cod,
                             prod.Referencia,
                             Marca = mar.Descricao,
                             prod.Descricao,
                             prod.UnidadeVenda,
                             prod.UnidadeVendaEmbalagem,
                             prod.QuantidadeProdutosEmbalagem,
                             prod.PesoBruto,
                             prod.Cubagem,
                             Grupo = grp.Descricao,
                             l.Quantidade,
                             Saldo = (l.it.Quantidade ?? 0) - (l.it.QuantidadeEntregue ?? 0),
                             CodClientes = l.ped.CodClientes ?? 0,
                             Cliente = cli.Descricao,
                             Transportador = tra.Descricao,
                             CodEmpresas = l.ped.CodEmpresas ?? 0,
                             l.CodExpedicao,
                             l.CodExpedicaoItens,
                             CodPedidos = l.ped.Cod,
                             CodPedidosItens = l.it.Cod,
                             NumeroPedido = l.ped.Numero,
                             l.ped.Situacao
                         }).ToList();

            // Weight and cubage scale with the line's quantity, so 5 units of gross weight 2.5
            // give 12.5. The package text divides quantity by units per package (24 by 12 gives
            // 2), formats it with FormatHelper.Valor and appends the package unit. It stays empty
            // when units per package is null or zero, so no division by zero happens.
            var lista = dados.Select(x => new MV_ExpedicaoPedidosItens
            {
                Cod = x.Cod,
                Referencia = x.Referencia ?? string.Empty,
                Marca = x.Marca ?? string.Empty,
                Descricao = x.Descricao,
                UN = x.UnidadeVenda ?? string.Empty,
                UNC = x.UnidadeVendaEmbalagem ?? string.Empty,
                PesoBruto = x.Quantidade * (x.PesoBruto ?? 0),
                Cubagem = x.Quantidade * (x.Cubagem ?? 0),
                QuantidadeEmbalagem = (x.QuantidadeProdutosEmbalagem ?? 0) > 0
                    ? FormatHelper.Valor(x.Quantidade / x.QuantidadeProdutosEmbalagem.Value, 0, 2) + " " + (x.UnidadeVendaEmbalagem ?? string.Empty)
                    : string.Empty,
                Tratamento = string.Empty,
                Embalagem = string.Empty,
                Peneira = string.Empty,
                Quantidade = x.Quantidade,
                Saldo = x.Saldo,
                CodClientes = x.CodClientes,
                Cliente = x.Cliente,
                Transportador = x.Transportador ?? string.Empty,
                LocalEstoque = string.Empty,
                Fornecedor = string.Empty,
                DescricaoGrupo = x.Grupo ?? string.Empty,
                CodEmpresas = x.CodEmpresas,
                CodExpedicao = x.CodExpedicao,
                CodExpedicaoItens = x.CodExpedicaoItens,
                CodPedidos = x.CodPedidos,
                CodPedidosItens = x.CodPedidosItens,
                Situacao = x.Situacao,
                LoteSeparacao = string.Empty
            }).ToList();

            if (!filtros.Analitico && filtros.Ordem == 3)
            {
                // The synthetic printout: one line per product with the quantities, balances,
                // weights and cubage summed.
                lista = lista.GroupBy(x => x.Cod).Select(g =>
                {
                    // The group's first line is reused and changed in place, so its client, order
                    // and expedition codes come from that line alone; lines of 3 and 5 units
                    // become one line of 8. The package text is cleared because it described only
                    // the first line's quantity.
                    var primeiro = g.First();
                    primeiro.Quantidade = g.Sum(x => x.Quantidade);
                    primeiro.Saldo = g.Sum(x => x.Saldo);
                    primeiro.PesoBruto = g.Sum(x => x.PesoBruto);
                    primeiro.Cubagem = g.Sum(x => x.Cubagem);
                    primeiro.QuantidadeEmbalagem = string.Empty;
                    return primeiro;
                }).ToList();
            }

            // Ordem 2 sorts by order then description, 3 by description then order, and any other
            // value, including the default 1, by client, order and description.
            switch (filtros.Ordem)
            {
                case 2:
                    return lista.OrderBy(x => x.CodPedidos).ThenBy(x => x.Descricao).ToList();
                case 3:
                    return lista.OrderBy(x => x.Descricao).ThenBy(x => x.CodPedidos).ToList();
                default:
                    return lista.OrderBy(x => x.Cliente).ThenBy(x => x.CodPedidos).ThenBy(x => x.Descricao).ToList();
            }
        }
    }
}

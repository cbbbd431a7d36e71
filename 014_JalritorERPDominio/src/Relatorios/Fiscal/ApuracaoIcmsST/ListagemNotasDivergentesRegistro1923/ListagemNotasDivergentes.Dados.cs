// The rows of the divergence listing (sale items of register 1923), which GerarRelatorio reads through
// CarregarDados.
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923
{
    public partial class ListagemNotasDivergentes
    {
        /// <summary>
        /// The items of the company's normal notes issued in the month AnoMes (e.g. 202304) that a
        /// refund link names as the sale, or only those of listaNotasItensVendas when the caller
        /// gives it (then with the quantity given there). DivergenteGia is "Sim" when the quantity
        /// linked from purchases issued up to that month differs from the sale's quantity, "Não"
        /// otherwise.
        /// </summary>
        private List<MV_NotasDivergentes> CarregarDados(FiltrosListagemNotasDivergentes filtros)
        {
            // AnoMes is read as yyyyMM: 202304 / 100 gives year 2023 and 202304 % 100 gives month
            // 4, so the period starts on 1 April 2023; a month part outside 1 to 12 makes the
            // DateTime constructor throw.
            DateTime dataInicial = new DateTime(filtros.AnoMes / 100, filtros.AnoMes % 100, 1);
            // The bound is exclusive because the query below uses <, so every moment of 30 April
            // is kept and 1 May itself is left out.
            DateTime dataFinal = dataInicial.AddMonths(1);

            // The Any subquery keeps only items that some refund link names as the sale side; an
            // item with several links still gives a single row here.
            var query = from it in db.TAB_NotasItens
                        join nt in db.TAB_Notas on it.CodNotas equals nt.Cod
                        join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                        where nt.CodEmpresas == filtros.CodEmpresas
                              && nt.DataEmissao >= dataInicial
                              && nt.DataEmissao < dataFinal
                              && nt.Situacao == "N"
                              && db.TAB_NotasItensRessarcimentoICMSST.Any(r => r.CodNotasItensSaida == it.Cod)
                        select new MV_NotasDivergentes
                        {
                            // CodNotasItensVenda gets the same item code as CodNotasItens, so the
                            // purchase groups built below are matched on the sale item itself.
                            CodNotas = nt.Cod,
                            CodNotasItens = it.Cod,
                            CodNotasItensVenda = it.Cod,
                            NumeroNota = (int)nt.NumeroNota,
                            Data = nt.DataEmissao,
                            CodProdutos = prod.Cod,
                            Produto = it.DescricaoProduto ?? prod.Descricao,
                            CST = it.SituacaoTributaria,
                            Modelo = nt.Modelo,
                            Quantidade = it.QuantidadeLiquida
                        };

            // The database query runs here; the optional filter by the caller's list that follows
            // works on the loaded rows in memory.
            List<MV_NotasDivergentes> notas = query.ToList();

            if (filtros.listaNotasItensVendas != null)
            {
                // Items not in the caller's list drop out, even when they are linked to a refund.
                notas = notas.Where(n => filtros.listaNotasItensVendas.Any(v => v.CodNotasItens == n.CodNotasItens)).ToList();
                // The note's net quantity is replaced by the caller's figure; an item listed more
                // than once gets the sum, e.g. entries of 3 and 2 give 5.
                notas.ForEach(n => n.Quantidade = filtros.listaNotasItensVendas.Where(v => v.CodNotasItens == n.CodNotasItens).Sum(v => v.Quantidade));
            }

            // These codes become the Contains list that limits the purchase-link query to the sale
            // items still kept.
            List<int> codItensVenda = notas.Select(n => n.CodNotasItensVenda).ToList();

            // The purchase quantities linked to each sale item, by the purchase note's year and month.
            List<MV_NotasItensCompras> compras = (from ressar in db.TAB_NotasItensRessarcimentoICMSST
                                                  join itCompra in db.TAB_NotasItens on ressar.CodNotasItensCompra equals itCompra.Cod
                                                  join ntCompra in db.TAB_Notas on itCompra.CodNotas equals ntCompra.Cod
                                                  where codItensVenda.Contains(ressar.CodNotasItensSaida)
                                                  select new { ressar.CodNotasItensSaida, ressar.Quantidade, ntCompra.DataEmissao })
                                                  .ToList()
                                                  .GroupBy(x => new { x.CodNotasItensSaida, x.DataEmissao.Year, x.DataEmissao.Month })
                                                  .Select(g => new MV_NotasItensCompras
                                                  {
                                                      CodNotasItensVenda = g.Key.CodNotasItensSaida,
                                                      Ano = g.Key.Year,
                                                      Mes = g.Key.Month,
                                                      Quantidade = g.Sum(x => x.Quantidade ?? 0)
                                                  }).ToList();

            // Each purchase group's AnoMes text is compared ordinally with this text, so a group
            // counts only when its text sorts at or before it.
            string anoMes = filtros.AnoMes.ToString();
            // When the list is empty, the loop does nothing and an empty list is returned.
            foreach (var nota in notas)
            {
                // Later purchase months are left out: a sale with 10 linked units, 4 of them
                // bought in a later month, sums only 6.
                decimal quantidadeCompras = compras.Where(c => c.CodNotasItensVenda == nota.CodNotasItensVenda
                                                               && string.CompareOrdinal(c.AnoMes, anoMes) <= 0)
                                                   .Sum(c => c.Quantidade);

                // The comparison is exact decimal equality against the sale quantity, which is the
                // caller's sum when a list was given; an item with no linked purchase up to the
                // month sums 0 and is "Sim" unless its quantity is 0.
                nota.DivergenteGia = quantidadeCompras != nota.Quantidade ? "Sim" : "Não";
            }

            // The sort by date, note number and then item code keeps the items of one note
            // together and in a fixed order.
            return notas.OrderBy(n => n.Data).ThenBy(n => n.NumeroNota).ThenBy(n => n.CodNotasItens).ToList();
        }
    }
}

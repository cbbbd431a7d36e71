/*
 * Builds two stock movement summaries from lists the class already holds and writes the product
 * summary into a shared field. MontaResumoNaturezas returns totals per operation nature.
 * CarregaResumoProdutos first changes the shared item and lot collections in place: it appends lot
 * text to item labels, sets lot flags, removes single lots and fills blank lot names. It then
 * groups the items per product. In both summaries, TipoNota false counts as entry and true counts
 * as exit.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.Util;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        private List<MV_ResumoNaturezas> MontaResumoNaturezas()
        {
            // When the filter is off, an empty list is returned rather than null.
            if (filtros.ResumoNaturezas == false)
                return new List<MV_ResumoNaturezas>();

            // Grouping uses both code and name, so one code with two names gives two rows. A null
            // QuantidadeLiquida adds 0.
            var resumoNaturezas = listaMovimentacoesItens
               .GroupBy(it => new { it.CodNaturezaOperacao, it.NaturezaOperacao })
               .OrderBy(g => g.Key.CodNaturezaOperacao)
               .Select(g => new MV_ResumoNaturezas
               {
                   CodNatureza = g.Key.CodNaturezaOperacao,
                   Natureza = g.Key.NaturezaOperacao,
                   Quantidade = g.Sum(x => x.QuantidadeLiquida ?? 0m),
                   ValorEntrada = g.Where(x => !x.TipoNota).Sum(x => x.ValorTotal),
                   ValorSaida = g.Where(x => x.TipoNota).Sum(x => x.ValorTotal)
               }).ToList();

            return resumoNaturezas;
        }

        private void CarregaResumoProdutos()
        {
            // With the filter off, the field still gets an empty list, so later readers never see
            // the previous value.
            if (filtros.ResumoProdutos == false)
            {
                listaResumoProdutos = new List<MV_ResumoProdutos>();
            }
            else
            {
                // The join keeps only products that have at least one lot. Grouping on the lot's
                // code leaves each code once.
                var listaCodProdutos = movimentacoesResumoProdutos.Join(movimentacoesLotesResumoProdutos,
                    it => it.CodProdutos,
                    lt => (int?) lt.CodProdutos,
                    (it, lt) => new {it, lt}).GroupBy(a => a.lt.CodProdutos, a => a.lt).
                    Select(g => g.Key).ToList();

                foreach (var codProdutos in listaCodProdutos)
                {
                    var itensProd = movimentacoesResumoProdutos.Where(x => x.CodProdutos == codProdutos).ToList();

                    // This is a separate copy, so removing from the shared lot list below does not
                    // disturb the foreach.
                    List<MV_MovimentacoesLotes> listaLotes =
                        movimentacoesLotesResumoProdutos.Where(x => x.CodProdutos == codProdutos).ToList();
                    foreach (var lote in listaLotes)
                    {
                        // With exactly one lot, the lot text goes onto every item label and the
                        // product is not treated as split by lot. The lot is then dropped from the
                        // shared lot list.
                        if (listaLotes.Count == 1)
                        {
                            itensProd.ForEach(x =>
                            {
                                x.ProdutoGradeLote = x.ProdutoGradeLote +
                                    (!string.IsNullOrWhiteSpace(lote.Lote) ? " " + lote.Lote : "");
                                x.TemLoteGrade = false;
                            });
                            movimentacoesLotesResumoProdutos.Remove(lote);
                        }
                        else
                        {
                            // With several lots, every item of the product is flagged, which later
                            // turns on ExibirLotesEmResumoProdutos.
                            itensProd.ForEach(x => x.TemLoteGrade = true);
                            if (string.IsNullOrWhiteSpace(lote.Lote))
                            {
                                lote.Lote = "Sem " + lote.GradeLote;
                                // A blank lot takes whatever the named lots do not cover. For
                                // example, items totalling 10, lots of 4 and 3, and a blank lot at
                                // 0 give 10 - 7 = 3.
                                lote.QuantidadeLiquida =
                                    itensProd.Sum(x => x.QuantidadeLiquida ?? 0m) - listaLotes.Sum(x => x.QuantidadeLiquida);
                            }
                        }
                    }
                }
                // MOVIMENTAÇÕES RESUMO POR PRODUTO
                var listaResumoGroupProdutos = movimentacoesResumoProdutos
                    .GroupBy(it =>
                        new
                        {
                            it.CodProdutos,
                            it.Produto,
                            it.ProdutoGradeLote,
                            it.NCM
                        })
                    .Select(g => new
                    {
                        g.Key.CodProdutos,
                        Produto = !string.IsNullOrWhiteSpace(g.Key.ProdutoGradeLote) ? g.Key.ProdutoGradeLote : g.Key.Produto,
                        g.Key.NCM,
                        QuantidadeEntrada = g.Where(x => !x.TipoNota).Sum(x => x.QuantidadeLiquida),
                        ValorTotalEntrada = g.Where(x => !x.TipoNota).Sum(x => x.ValorTotal),
                        QuantidadeSaida = g.Where(x => x.TipoNota).Sum(x => x.QuantidadeLiquida),
                        ValorTotalSaida = g.Where(x => x.TipoNota).Sum(x => x.ValorTotal),
                        TemLoteGrade = g.Select(x => (x.TemLoteGrade)).Any(x => x),
                    })
                    .OrderBy(prod => prod.Produto)
                    .Select(prod =>
                    {
                        // Each unit value divides the total by the quantity only when the quantity
                        // is above 0; otherwise it divides by 1. So a total of 50 with quantity 4
                        // gives 12.5, and with quantity 0 gives 50. A null result becomes 0.
                        var res = new MV_ResumoProdutos()
                            {
                                CodProdutos = prod.CodProdutos ?? 0,
                                Produto = prod.Produto,
                                NCM = prod.NCM,
                                QuantidadeEntrada = prod.QuantidadeEntrada ?? 0,
                                ValorUnitarioEntrada =
                                    prod.ValorTotalEntrada /
                                    (((prod.QuantidadeEntrada ?? 0) > 0) ? prod.QuantidadeEntrada : 1) ?? 0,
                                ValorTotalEntrada = prod.ValorTotalEntrada,
                                QuantidadeSaida = prod.QuantidadeSaida ?? 0,
                                ValorUnitarioSaida =
                                    prod.ValorTotalSaida / (((prod.QuantidadeSaida ?? 0) > 0) ? prod.QuantidadeSaida : 1) ??
                                    0,
                                ValorTotalSaida = prod.ValorTotalSaida,
                                ExibirLotesEmResumoProdutos = filtros.MostrarLotesGrades && prod.TemLoteGrade
                            };

                        return res;
                    })
                    .ToList();

                // Stored in the field rather than returned, unlike the natures summary.
                listaResumoProdutos = listaResumoGroupProdutos;
            }
        }
    }
}

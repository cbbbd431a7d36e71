/*
 * Post-processes the movement item, lot and product lists shared across this partial class.
 * Outside analysis "P", an item paired with exactly one lot gets that lot appended to its text and
 * the lot row dropped. Under "P", products of flagged items are flagged and their blank lots
 * dropped. Which items get flagged depends on which lots remain, so it changes with whether the
 * single-lot step ran first.
 */
#region

using System;
using System.Linq;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.Util.Report;
using System.Data;

#endregion

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        private void AjustaItensComLoteGradeUnico()
        {
            if (filtros.Analise == "P")
                return;

            // CodItens distintos que possuem um único Lote
            var listaItensComMaisDeUmLote = (from it in listaMovimentacoesItens
                                             join lt in listaMovimentacoesLotes
                                             on it.CodNotasItens equals lt.CodNotasItens
                                             group new { it, lt } by lt.CodNotasItens into g
                                             where g.Count() == 1
                                             select g.Key).ToList();

            // The Count check counts joined pairs, so a code that appears twice in the item list
            // is skipped as well.
            foreach (var codItensLote in listaItensComMaisDeUmLote)
            {
                MV_MovimentacoesItens itens = listaMovimentacoesItens.Find(x => x.CodNotasItens == codItensLote);
                MV_MovimentacoesLotes lote = listaMovimentacoesLotes.Find(x => x.CodNotasItens.Equals(codItensLote));
                // Example: ProdutoGradeLote "Camisa" with lot "L7" becomes "Camisa L7"; removing
                // the lot keeps it out of later lot handling.
                itens.ProdutoGradeLote += " " + lote.Lote;
                listaMovimentacoesLotes.Remove(lote);
            }
        }

        private void AjustaItensComLoteGrade()
        {

            // Holds one entry per joined pair, so a code repeats once per lot; Find below always
            // succeeds because the join guarantees a matching item.
            List<int> listaItensComMaisDeUmLote = (from it in listaMovimentacoesItens
                                                   join lt in listaMovimentacoesLotes
                                                   on it.CodNotasItens equals lt.CodNotasItens
                                                   select lt.CodNotasItens).ToList();

            foreach (var codItens in listaItensComMaisDeUmLote)
            {
                MV_MovimentacoesItens itens = listaMovimentacoesItens.Find(x => x.CodNotasItens == codItens);
                itens.TemLoteGrade = true;
            }
        }

        private void AjustaProdutosComLoteGrade()
        {
            if (filtros.Analise != "P")
                return;

            // CodProdutos distintos que possuem lote/grade
            var listaCodProdComLoteGrade = listaMovimentacoesItens.Where(it => it.TemLoteGrade).GroupBy(it => it.CodProdutos).Select(g => g.Key).ToList();

            foreach (var codProdutos in listaCodProdComLoteGrade)
            {
                MV_MovimentacoesProdutos prod = listaMovimentacoesProdutos.Find(x => x.CodProdutos == codProdutos);
                // ToList copies the matches so the ForEach below can remove from
                // listaMovimentacoesLotes without changing the list it walks.
                List<MV_MovimentacoesLotes> listaLote = listaMovimentacoesLotes.Where(x => x.CodProdutos == codProdutos).ToList();
                // A product code missing from the product list is not flagged, but its blank lots
                // are still removed.
                if (prod != null)
                    prod.TemLoteGrade = true;

                listaLote.ForEach(delegate (MV_MovimentacoesLotes lote)
                {
                    if (string.IsNullOrWhiteSpace(lote.Lote)) listaMovimentacoesLotes.Remove(lote);
                });
            }
        }
    }
}

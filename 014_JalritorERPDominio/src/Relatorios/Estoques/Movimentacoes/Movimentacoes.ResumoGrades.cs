/*
 * Builds a per-grade summary of moved stock by left-joining each movement item to its grade lots,
 * optionally keeping one product, then grouping by grade position, sorting, and totalling quantity
 * and value. It reads the shared fields filtros, listaMovimentacoesItens and
 * listaMovimentacoesLotesResumoGrades, so these must be filled first.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        private List<MV_ResumoGrades> MontaResumoGrades(int codProdutos = 0)
        {
            // With the ResumoGrades filter off, an empty list is returned and no join runs.
            if (!filtros.ResumoGrades) return new List<MV_ResumoGrades>();

            var response = new List<MV_ResumoGrades>();
            // SelectMany with DefaultIfEmpty gives a null lot when an item has no matching lot or
            // ControlaGrade is false; such rows, and lots with an empty Grade, get Ordenacao 0,
            // "Sem Grade" and the item's own net quantity.
            var lista = listaMovimentacoesItens.SelectMany(it => listaMovimentacoesLotesResumoGrades.Where(x => x.CodNotasItens == it.CodNotasItens && it.ControlaGrade).DefaultIfEmpty(), (it, itl) => new
            {
                Ordenacao = itl != null && itl.Grade != string.Empty ? 1 : 0,
                Grade = itl != null && itl.Grade != string.Empty ? itl.Grade : "Sem Grade",
                TipoGrade = itl == null ? "" : itl.TipoGrade,
                OrdemLinha = itl == null ? 0 : itl.OrdemLinha,
                OrdemColuna = itl == null ? 0 : itl.OrdemColuna,
                Linha = itl == null ? "" : itl.TipoGrade + " " + itl.Linha,
                Coluna = itl == null ? "" : itl.Coluna,
                it.CodProdutos,
                Quantidade = itl != null && itl.Grade != string.Empty ? itl.QuantidadeLiquida : it.QuantidadeLiquida,
                it.ValorUnitario,
            }).ToList();

            // Zero or a negative code keeps every product.
            if (codProdutos > 0)
                lista = lista.Where(x => x.CodProdutos == codProdutos).ToList();

            var listaGrades = lista.GroupBy(g => new { g.Ordenacao, g.Grade, g.TipoGrade, g.OrdemLinha, g.OrdemColuna, g.Linha, g.Coluna });

            // Quantity order puts the largest summed quantity first; otherwise Ordenacao 0 places
            // ungraded groups before graded ones.
            if (filtros.OrdemResumoGrades == OrdemResumoGrades.Quantidade)
                listaGrades = listaGrades
                    .OrderByDescending(g => g.Sum(x => x.Quantidade))
                    .ThenBy(g => g.Key.Ordenacao)
                    .ThenBy(g => g.Key.TipoGrade)
                    .ThenBy(g => g.Key.OrdemLinha)
                    .ThenBy(g => g.Key.OrdemColuna)
                    .ThenBy(g => g.Key.Linha)
                    .ThenBy(g => g.Key.Coluna)
                    .ThenBy(g => g.Key.Grade);
            else
                listaGrades = listaGrades
                    .OrderBy(g => g.Key.Ordenacao)
                    .ThenBy(g => g.Key.TipoGrade)
                    .ThenBy(g => g.Key.OrdemLinha)
                    .ThenBy(g => g.Key.OrdemColuna)
                    .ThenBy(g => g.Key.Linha)
                    .ThenBy(g => g.Key.Coluna)
                    .ThenBy(g => g.Key.Grade);

            // Null products count as zero, so rows 2×10 and 3×12 give Quantidade 5 and Valor 56.
            response = listaGrades.Select(g => new MV_ResumoGrades
            {
                Grade = g.Key.Grade,
                Linha = g.Key.Ordenacao == 0 ? "Sem Grade" : g.Key.Linha,
                Coluna = g.Key.Ordenacao == 0 ? "Sem Grade" : g.Key.Coluna,
                Quantidade = g.Sum(x => x.Quantidade.GetValueOrDefault()),
                Valor = g.Sum(x => (x.Quantidade * x.ValorUnitario).GetValueOrDefault()),
            }).ToList();

            return response;
        }
    }
}

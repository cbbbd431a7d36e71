/*
 * Builds the cost-center, lot and payment-form parts of a stock movement report from lists held as
 * fields of this partial class. The per-note and per-product methods filter one of those lists by
 * a key. The summary methods group a whole list and sum its values. CarregaResumoFormasPagamento
 * stores its result in listaResumoFormasPagamento instead of returning it, so it reads whatever
 * listaMovimentacoesFormasPagamento holds when it is called.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util.AppPortal;
using Jalritor.Util;
using ModelView = Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        private List<ModelView.MV_MovimentacoesCentroCusto> MontaMovimentacoesCentroCusto(int codNotas)
        {
            // Rows of one note that share center and sub-center are merged and their values
            // summed. The sub-center is appended after " - " only when it is not blank, so center
            // "Obra" with a blank sub-center gives "Obra".
            return resumoCentrosCustos.Where(re => re.CodNotas == codNotas)
            .GroupBy(re => new { re.CodNotas, re.CodCentrosCusto, re.CodSubCentrosCusto, re.CentroCusto, re.SubCentroCusto })
            .Select(g => new ModelView.MV_MovimentacoesCentroCusto
            {
                CodNotas = g.Key.CodNotas,
                Descricao = g.Key.CentroCusto
                + (!string.IsNullOrWhiteSpace(g.Key.SubCentroCusto) ? " - " + g.Key.SubCentroCusto : string.Empty),
                Valor = g.Sum(x => x.Valor)
            })
            .Distinct()
            .ToList();
        }

        private List<ModelView.MV_ResumoCentrosCusto> CarregaResumoCentroCusto()
        {
            // Groups across all notes. TipoNota false adds to ValorEntrada and true adds to
            // ValorSaida, so a center seen on only one side gets zero on the other.
            return resumoCentrosCustos
            .GroupBy(cc => new { cc.CodCentrosCusto, cc.CodSubCentrosCusto, cc.CentroCusto, cc.SubCentroCusto })
            .Select(g =>
            new ModelView.MV_ResumoCentrosCusto
            {
                CodCentrosCusto = g.Key.CodCentrosCusto,
                CodSubCentrosCusto = g.Key.CodSubCentrosCusto,
                CentroCusto = g.Key.CentroCusto,
                SubCentroCusto = g.Key.SubCentroCusto,
                ValorEntrada = g.Where(x => !x.TipoNota).Sum(x => x.Valor),
                ValorSaida = g.Where(x => x.TipoNota).Sum(x => x.Valor)
            })
            .ToList();
        }

        private List<ModelView.MV_MovimentacoesLotes> MontaMovimentacoesLotes(int CodNotasItens)
        {
            // Builds a new list on each call, which is empty when no lot matches the item.
            return listaMovimentacoesLotes
                .Where(x => x.CodNotasItens == CodNotasItens)
                .ToList();
        }

        private List<ModelView.MV_MovimentacoesLotes> MontaMovimentacoesLotesResumoProdutos(int codProdutos)
        {
            return movimentacoesLotesResumoProdutos.Where(x => x.CodProdutos == codProdutos).ToList();
        }

        private List<ModelView.MV_MovimentacoesFormasPagamento> MontaMovimentacoesFormasPagamento(int CodNotas)
        {
            return listaMovimentacoesFormasPagamento.Where(x => x.CodNotas == CodNotas).ToList();
        }

        private void CarregaResumoFormasPagamento()
        {
            // OrderBy is stable, so banks sharing a Tipo keep the order in which they first
            // appear.
            listaResumoFormasPagamento = listaMovimentacoesFormasPagamento
       .GroupBy(fp => new { fp.Tipo, fp.Banco })
       .OrderBy(g => g.Key.Tipo)
       .Select(g => new ModelView.MV_MovimentacoesFormasPagamento
       {
           Tipo = g.Key.Tipo,
           Banco = g.Key.Banco,
           Valor = g.Sum(x => x.Valor)
       })
       .ToList();
        }
    }
}

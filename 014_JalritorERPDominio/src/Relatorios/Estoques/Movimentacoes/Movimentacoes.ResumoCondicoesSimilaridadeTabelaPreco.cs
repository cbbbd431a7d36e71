/*
 * Builds three optional summaries from the already loaded listaMovimentacoesItens: payment totals
 * per payment condition, read from the database for those items' notes; entry and exit totals per
 * similarity group; and value per price table. Each method checks its own flag in filtros and
 * leaves an empty list when the flag is off, so the list fields are set either way. All three must
 * run after listaMovimentacoesItens is filled.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    using ModelView;

    public partial class Movimentacoes
    {
        void CarregaResumoCondicoesPagamento()
        {
            listaResumoCondicoesPagamento = new List<MV_ResumoCondicoesPagamento>();
            if (!filtros.ResumoCondicoesPagamento)
                return;

            // Note codes of the loaded items, used as an in-memory Contains filter in the database
            // query below.
            var listaMovimentacoesItensNotas = listaMovimentacoesItens.Select(s => s.CodNotas).ToList();
            // The left join keeps payments whose condition code has no match, and a null CodNotas
            // is compared as 0.
            var itens = from fp in _db.TAB_NotasFormasPagamento
                        from cond in _db.TAB_Condicoes.Where(x => x.Cod == fp.CodCondicoesPagamentos).DefaultIfEmpty()
                        where listaMovimentacoesItensNotas.Contains(fp.CodNotas ?? 0)
                        group fp by new { cond.Descricao }
                into g
                        select new MV_ResumoCondicoesPagamento()
                        {
                            // Payments with no matching condition, or one with a null description,
                            // are grouped together under this label.
                            DescricaoCondicao = g.Key.Descricao ?? "Condição não informada",
                            ValorTotalCondicao = g.Sum(s => s.Valor ?? 0)
                        };

            listaResumoCondicoesPagamento = itens.ToList();
        }

        void CarregaResumoGrupoSimilaridade()
        {
            if (!filtros.ResumoGrupoSimilaridade)
            {
                listaResumoGrupoSimilaridade = new List<MV_ResumoGrupoSimilaridade>();
                return;
            }

            // Items with TipoNota false count as entries and true as exits, and a null
            // QuantidadeLiquida adds 0.
            listaResumoGrupoSimilaridade = listaMovimentacoesItens
                .GroupBy(it => new { it.GrupoSimilaridade })
                .OrderBy(g => g.Key.GrupoSimilaridade)
                .Select(g => new MV_ResumoGrupoSimilaridade
                {
                    GrupoSimilaridade = g.Key.GrupoSimilaridade,
                    QuantidadeEntrada = g.Where(x => !x.TipoNota).Sum(x => x.QuantidadeLiquida ?? 0),
                    QuantidadeSaida = g.Where(x => x.TipoNota).Sum(x => x.QuantidadeLiquida ?? 0),
                    ValorEntrada = g.Where(x => !x.TipoNota).Sum(x => x.ValorTotal),
                    ValorSaida = g.Where(x => x.TipoNota).Sum(x => x.ValorTotal)
                }).ToList();
        }

        void CarregaResumoTabelaPreco()
        {
            if (!filtros.ResumoTabelaPreco)
            {
                listaResumoTabelaPreco = new List<MV_ResumoTabelaPreco>();
                return;
            }

            // Grouping is sorted by the raw table name before an empty name is relabelled, so the
            // empty-name group comes ahead of named ones.
            listaResumoTabelaPreco = listaMovimentacoesItens
                .GroupBy(it => new { it.CodProdutosPrecosTipos, it.TabelaPreco })
                .OrderBy(g => g.Key.TabelaPreco)
                .Select(g => new MV_ResumoTabelaPreco
                {
                    CodProdutosPrecosTipos = g.Key.CodProdutosPrecosTipos,
                    TabelaPreco = g.Key.TabelaPreco == string.Empty ? " Sem Tabela de Preço" : g.Key.TabelaPreco,
                    Valor = g.Sum(x => x.ValorTotal)
                }).ToList();
        }
    }
}

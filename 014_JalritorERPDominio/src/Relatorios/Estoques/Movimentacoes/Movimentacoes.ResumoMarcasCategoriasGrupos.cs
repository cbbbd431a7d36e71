/*
 * Builds the stock-movement report's summary rows by brand, product category and group from the
 * already loaded movement items, so those items must be filled before any of these methods runs.
 * Each method writes one list field and leaves it empty when its filter flag is off. Rows split
 * entries (TipoNota false) from exits (TipoNota true) by net quantity and total value.
 */
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.Util;
using Jalritor.Util.Report;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        #region Métodos

        #region Resumo

        private void CarregaResumoMarcas()
        {
            // Setting an empty list rather than leaving the field unchanged keeps later readers
            // from seeing stale or null data when this summary is off.
            if (!this.filtros.ResumoMarcas)
            {
                this.listaResumoMarcas = new List<MV_ResumoMarcas>();

                return;
            }

            // The grouping key holds both code and name, so two codes sharing one name give two
            // rows, which sort next to each other by name. Example: entry qty 5 value 100, exit
            // qty 2 value 50, exit with null qty value 10 give entry 5/100 and exit 2/60.
            this.listaResumoMarcas = this.listaMovimentacoesItens
                .GroupBy(it => new { it.CodProdutosMarcas, it.Marca })
                .OrderBy(g => g.Key.Marca)
                .Select(g => new MV_ResumoMarcas
                {
                    Marca = g.Key.Marca == string.Empty ? " Sem Marca" : g.Key.Marca,
                    QuantidadeEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                    QuantidadeSaida = g.Where(x => x.TipoNota == true).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                    ValorEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.ValorTotal),
                    ValorSaida = g.Where(x => x.TipoNota == true).Sum(x => x.ValorTotal),

                }).ToList();
        }

        private void CarregaResumoCategoriaProdutos()
        {
            if (!this.filtros.ResumoCategoriaProdutos)
            {
                this.listaResumoCategoriaProdutos = new List<MV_ResumoCategoriaProdutos>();

                return;
            }

            // This works like the brand summary, but a blank category name becomes a fixed label
            // after sorting, so that row keeps its sort position as an empty name.
            this.listaResumoCategoriaProdutos = this.listaMovimentacoesItens
                .GroupBy(it => new { it.CodCategorias, it.Categoria })
                .OrderBy(g => g.Key.Categoria)
                .Select(g => new MV_ResumoCategoriaProdutos
                {
                    Categoria = g.Key.Categoria == string.Empty ? "Sem Categoria Cadastrada" : g.Key.Categoria,
                    QuantidadeEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                    QuantidadeSaida = g.Where(x => x.TipoNota == true).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                    ValorEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.ValorTotal),
                    ValorSaida = g.Where(x => x.TipoNota == true).Sum(x => x.ValorTotal)
                }).ToList();
        }

        private void CarregaResumoGrupos()
        {
            if (!this.filtros.ResumoGrupos)
            {
                this.listaResumoGrupos = new List<MV_ResumoGrupos>();
                return;
            }

            // Unlike the brand and category summaries, the group name is copied as it is, so a
            // blank group stays blank in the row.
            this.listaResumoGrupos = this.listaMovimentacoesItens
                .GroupBy(it => new { it.CodProdutosGrupos, it.Grupo })
                .OrderBy(g => g.Key.Grupo)
                .Select(g => new MV_ResumoGrupos
                {
                    Grupo = g.Key.Grupo,
                    QuantidadeEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                    QuantidadeSaida = g.Where(x => x.TipoNota == true).Sum(x => x.QuantidadeLiquida.GetValueOrDefault()),
                    ValorEntrada = g.Where(x => x.TipoNota == false).Sum(x => x.ValorTotal),
                    ValorSaida = g.Where(x => x.TipoNota == true).Sum(x => x.ValorTotal)
                }).ToList();
        }

        #endregion

        #endregion
    }
}

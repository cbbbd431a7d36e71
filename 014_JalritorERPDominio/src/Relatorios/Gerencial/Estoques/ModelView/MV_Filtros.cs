/*
 * Holds the filter choices for a stock report: the date range as text, company and brand codes as
 * text lists, product codes, the analysis level, the monthly periods, and flags that add columns
 * or totals. Movimentacao reads it to build its query and its totals.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.ModelView
{
    public class MV_Filtros
    {
        public MV_Filtros()
        {
            // Both lists start empty, so callers can add to them directly. The report loops over
            // PeriodosMovimentacao to make one quantity column per entry.
            this.PeriodosMovimentacao = new List<string>();
            this.CodProdutosGrupos = new List<int>();
        }

        public Enumerados.Analise Analise { get; set; }
        public int CodCategorias { get; set; }
        public string CodEmpresas { get; set; }
        public int CodGrupoPai { get; set; }
        public List<int> CodProdutos { get; set; }
        public string CodMarcas { get; set; }
        public string DataFinal { get; set; }
        public string DataInicial { get; set; }
        /// <summary>
        /// A positive value drops products whose stock covers more months of average sales than
        /// this. Zero keeps every product.
        /// </summary>
        public decimal DispMeses { get; set; }
        public bool ExibirCategoriaProduto { get; set; }
        public string FiltroPesquisa { get; set; }
        public Enumerados.RotatividadeProdutos RotatividadeProdutos { get; set; }
        public string TipoEstoque { get; set; }
        public Enumerados.Estoque EstoqueDisponivel { get; set; }
        public Enumerados.Estoque Estoque { get; set; }
        public Enumerados.Estoque Disponivel { get; set; }
        public bool UsarControleMarcas { get; set; }
        public bool UsarControleReferencias { get; set; }
        /// <summary>
        /// Each entry is a month as yyyyMM, as returned by
        /// Movimentacao.RetornaPeriodosMovimentacao. The report reads characters 0–3 as the year
        /// and 4–5 as the month.
        /// </summary>
        public List<string> PeriodosMovimentacao { get; set; }
        public List<int> CodProdutosGrupos { get; set; }        
        public bool MostrarTotalEstoque { get; set; }
        public Enumerados.TipoCusto TipoCusto { get; set; }

    }
}

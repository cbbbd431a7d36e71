using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    /// <summary>
    /// Holds the filters for a kardex reprocessing request: the company, stock types, optional
    /// movement period, categories, groups, products, a start date, the adjustment records, and a
    /// flag for reprocessing based on invoices.
    /// </summary>
    public class EstoqueKardexReprocessar
    {
        public int CodEmpresas { get; set; }
        /// <summary>
        /// The list properties are not initialized, so they stay null unless the caller assigns
        /// them.
        /// </summary>
        public List<int> TipoEstoque { get; set; }
        public DateTime? PeriodoMovimentoKardexInicial { get; set; }
        public DateTime? PeriodoMovimentoKardexFinal { get; set; }
        public List<int> CodCategorias { get; set; }
        public List<int> CodProdutosGrupos { get; set; }
        public List<int> CodProdutos { get; set; }
        public DateTime DataInicial { get; set; }
        public RegistrosDeAcertos RegistrosDeAcertos { get; set; }
        public bool ReprocessamentoNotaFiscal { get; set; }
    }
}

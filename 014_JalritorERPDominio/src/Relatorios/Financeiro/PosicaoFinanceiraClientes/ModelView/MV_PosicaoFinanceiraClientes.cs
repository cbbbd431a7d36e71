/*
 * Holds one title row of the main report. A list of these rows is the report's
 * MV_PosicaoFinanceiraClientes data source. The query predicate is built over this type and tests
 * its nature, company, client, issue date, nature type and note code.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes.ModelView
{
    public class MV_PosicaoFinanceiraClientes
    {
        public int CodBancos { get; set; }
        public int CodClientes { get; set; }
        public int CodEmpresas { get; set; }
        /// <summary>
        /// When a cost-centre filter is active, this is matched against
        /// TAB_NotasCentrosCusto.CodNotas.
        /// </summary>
        public int CodNotas { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public long NotaReferencia { get; set; }
        public int CodTitulos { get; set; }
        /// <summary>
        /// This is the field the inclusive start and end date filters compare against.
        /// </summary>
        public System.DateTime DataEmissao { get; set; }
        public Nullable<System.DateTime> DataPagamento { get; set; }
        public Nullable<System.DateTime> DataVencimento { get; set; }
        public decimal? Desconto { get; set; }
        public string DescricaoBanco { get; set; }
        public string DescricaoNatureza { get; set; }
        public decimal? Devolucao { get; set; }
        public string HistoricoPagamento { get; set; }
        public decimal? Juros { get; set; }
        public long NumeroNota { get; set; }
        public decimal? Saldo { get; set; }
        /// <summary>
        /// False means Entrada and true means Saida; a null value fails both checks of the Tipo
        /// filter.
        /// </summary>
        public bool? TipoNatureza { get; set; }
        public decimal? ValorContabil { get; set; }
        public decimal? ValorPago { get; set; }
        public decimal? ValorParcela { get; set; }
        public int DiasVencimento { get; set; }
    }
}

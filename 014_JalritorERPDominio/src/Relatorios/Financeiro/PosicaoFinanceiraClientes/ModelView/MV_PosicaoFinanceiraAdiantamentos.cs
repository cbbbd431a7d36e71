/*
 * Holds one row for the advances subreport. It has only get/set properties and no logic. A list of
 * these rows goes to the report engine under the data source name
 * MV_PosicaoFinanceiraAdiantamentos when the PosicaoFinanceiraAdiantamentos subreport is
 * processed.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes.ModelView
{
    public class MV_PosicaoFinanceiraAdiantamentos
    {
        public int CodPagamentos { get; set; }
        public int CodTitulo { get; set; }
        public int CodEmpresas { get; set; }
        public int CodSituacao { get; set; }
        /// <summary>
        /// Both dates are nullable, so a row without an issue or payment date carries null rather
        /// than DateTime.MinValue.
        /// </summary>
        public DateTime? DataEmissao { get; set; }
        public DateTime? DataPagamento { get; set; }
        public string DescricaoBanco { get; set; }
        public string DescricaoClientes { get; set; }
        public string DescricaoSituacao { get; set; }
        public string HistoricoPagamento { get; set; }
        public string NumeroTitulo { get; set; }
        public string ObservacaoHistorico { get; set; }
        public string Tipo { get; set; }
        /// <summary>
        /// Every amount is a nullable decimal, so an absent value stays null instead of showing as
        /// zero.
        /// </summary>
        public Decimal? TotalValorPagar { get; set; }
        public Decimal? TotalValorPagoPagar { get; set; }
        public Decimal? TotalValorReceber { get; set; }
        public Decimal? TotalValorPagoReceber { get; set; }
        public Decimal? ValorPagar { get; set; }
        public Decimal? ValorPago { get; set; }
        public Decimal? ValorPagoPagar { get; set; }
        public Decimal? ValorReceber { get; set; }
        public Decimal? ValorPagoReceber { get; set; }
        public int CodClientes { get; set; }


    }
}

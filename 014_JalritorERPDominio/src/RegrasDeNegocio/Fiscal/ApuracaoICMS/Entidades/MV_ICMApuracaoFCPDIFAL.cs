/*
 * View model of the per-state DIFAL and FCP assessment of a company and year-month. For each tax
 * it carries the same sequence of values, from previous credit balance through debits, credits and
 * deductions to the amount to pay and the credit to carry. Every value is a nullable decimal, so
 * null can tell an unfilled field apart from zero.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    public class MV_ICMApuracaoFCPDIFAL
    {
        public int Cod { get; set; }
        public int AnoMes { get; set; }
        public int CodEmpresas { get; set; }
        /// <summary>
        /// Marks a form bound to an existing record rather than a new one.
        /// </summary>
        public bool Edit { get; set; }
        /// <summary>
        /// Região
        /// </summary>
        public string UF { get; set; }
        /// <summary>
        /// DIFAL
        /// </summary>
        public decimal? ValorSaldoCredorAnteriorDifal { get; set; }
        /// <summary>
        /// Debit and credit totals and other entries used to reach the DIFAL balance before
        /// deductions.
        /// </summary>
        public decimal? ValorTotalDebitosDifal { get; set; }
        public decimal? ValorOutrosDebitosDifal { get; set; }
        public decimal? ValorTotalCreditosDifal { get; set; }
        public decimal? ValorOutrosCreditosDifal { get; set; }
        public decimal? ValorSaldoDevedorAntesDeducoesDifal { get; set; }
        public decimal? ValorDeducoesDifal { get; set; }
        /// <summary>
        /// Amount of DIFAL to pay after deductions.
        /// </summary>
        public decimal? ValorRecolherDifal { get; set; }
        public decimal? ValorSaldoCredorTransportarDifal { get; set; }
        /// <summary>
        /// FCP
        /// </summary>
        public decimal? ValorSaldoCredorAnteriorFCP { get; set; }
        /// <summary>
        /// Same sequence as the DIFAL group, for FCP.
        /// </summary>
        public decimal? ValorTotalDebitosFCP { get; set; }
        public decimal? ValorOutrosDebitosFCP { get; set; }
        public decimal? ValorTotalCreditosFCP { get; set; }
        public decimal? ValorOutrosCreditosFCP { get; set; }
        public decimal? ValorSaldoDevedorAntesDeducoesFCP { get; set; }
        public decimal? ValorDeducoesFCP { get; set; }
        public decimal? ValorRecolherFCP { get; set; }
        public decimal? ValorSaldoCredorTransportarFCP { get; set; }

        /// <summary>
        /// DIFAL paid through a separate payment slip, kept apart from both groups.
        /// </summary>
        public decimal? ValorDIFALRecolhidoGuia { get; set; }
    }
}

/*
 * One taxable event for an individual: an optional date, the gross income, the withheld IRRF and
 * the nature-of-income code.
 */
using System;

namespace Jalritor.EFDReinf.Entidade
{
    public class BeneficiarioPessoaFisicaPagamentosFatoGerador
    {
        public BeneficiarioPessoaFisicaPagamentosFatoGerador() { }

        /// <summary>
        /// Nullable, so an unset date stays null instead of DateTime.MinValue.
        /// </summary>
        public DateTime? DataFatoGerador { get; set; }
        public decimal ValorRendimentoBruto { get; set; }
        public decimal ValorIRRF { get; set; }
        public string CodigoNaturezaRendimento { get; set; }
    }
}

/*
 * One taxable event for a legal-entity beneficiary: date, gross value, FCI/SCP data, the country
 * code for residence abroad, and one set of retentions.
 */
using Jalritor.EFDReinf.UtilReinf;
using System;

namespace Jalritor.EFDReinf.Entidade
{
    public class BeneficiarioPessoaJuridicaPagamentosFatoGerador
    {
        public BeneficiarioPessoaJuridicaPagamentosFatoGerador() { }

        public DateTime? DataFatoGerador { get; set; }
        public decimal ValorBruto { get; set; }
        /// <summary>
        /// Starts as "N" unless the caller sets it otherwise.
        /// </summary>
        public string IndicativoDecisaoJudicial { get; set; } = "N";
        public string IndicativoFciScp { get; set; }
        public string NumeroInscricaoFciScp { get; set; }
        public decimal PercentualSCP { get; set; }
        public string CodigoPaisResidenciaExterior { get; set; }
        /// <summary>
        /// The constructor does not create this, so it stays null until a caller assigns it.
        /// </summary>
        public BeneficiarioPessoaJuridicaPagamentosFatoGeradorRetencoes FatosGeradoresRetencoes { get; set; }
    }
}

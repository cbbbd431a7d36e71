/*
 * Represents an individual beneficiary identified by CPF, with payments grouped by nature of
 * income, plus the event id, receipt number and returned results.
 */
using System.Collections.Generic;

namespace Jalritor.EFDReinf.Entidade
{
    public class BeneficiarioPessoaFisica
    {
        public string ID { get; set; }
        public string CPFBeneficiario { get; set; }
        public string NomeBeneficiario { get; set; }
        /// <summary>
        /// Defaults to "1" when the caller sets nothing.
        /// </summary>
        public string TipoIsencaoImunidade { get; set; } = "1";
        public Retornos retEventos;
        public string Evento_numeroRecibo { get; set; }

        public BeneficiarioPessoaFisica()
        {
            // The list starts empty, so payments can be added directly.
            PagamentosBeneficiarioPessoaFisica = new List<BeneficiarioPessoaFisicaPagamentos>();
        }

        public List<BeneficiarioPessoaFisicaPagamentos> PagamentosBeneficiarioPessoaFisica { get; set; }
    }
}

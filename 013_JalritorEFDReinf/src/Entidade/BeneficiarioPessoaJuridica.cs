/*
 * Represents a legal-entity beneficiary identified by CNPJ, with its payment groups, event id,
 * receipt number and returned results.
 */
using System.Collections.Generic;
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class BeneficiarioPessoaJuridica
    {
        public string ID { get; set; }
        public Retornos retEventos;
        public string CNPJBeneficiario { get; set; }
        public string NomeBeneficiario { get; set; }
        /// <summary>
        /// Defaults to "1" unless the caller sets another value.
        /// </summary>
        public string TipoIsencaoImunidade { get; set; } = "1";
        public List<BeneficiarioPessoaJuridicaPagamentos> PagamentosBeneficiarioPessoaJuridica { get; set; }
        public string Evento_numeroRecibo { get; set; }

        public BeneficiarioPessoaJuridica()
        {
            // Created empty so payment groups can be appended without a null check; assigning null
            // to the property later undoes this.
            PagamentosBeneficiarioPessoaJuridica = new List<BeneficiarioPessoaJuridicaPagamentos>();
        }
    }
}

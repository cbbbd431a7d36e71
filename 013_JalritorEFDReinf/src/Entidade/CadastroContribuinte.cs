/*
 * Carries a taxpayer registration: validity start and end as text, the tax classification, four
 * integer indicatives, the contact person's data and the software house's data, plus the event id
 * and returned results.
 */
using System;using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util;

namespace Jalritor.EFDReinf.Entidade
{
    public class CadastroContribuinte : IEntidade
    {
        public string ID { get; set; }
        public Retornos retEventos;
        /// <summary>
        /// The validity bounds are strings, so their format is set by the code that fills and reads
        /// them.
        /// </summary>
        public string iniValid { get; set; }
        public string fimValid { get; set; }
        public string classificacaoTributaria { get; set; }
        /// <summary>
        /// The integer indicatives stay 0 when left unset.
        /// </summary>
        public int indicativoEscrituracao { get; set; }
        public int indicativoDesoneracao { get; set; }
        public int indicativoAcordoIsencaoMulta { get; set; }
        public int indicativoSituacaoPJ { get; set; }
        public string Contato_nomeContato { get; set; }
        public string Contato_cpfContato { get; set; }
        public string Contato_foneFixo { get; set; }
        public string Contato_foneCelular { get; set; }
        public string Contato_email { get; set; }
        public string Software_cnpjSoftwareHouse { get; set; }
        public string Software_nomeRazao { get; set; }
        public string Software_nomeContato { get; set; }
        public string Software_telefone { get; set; }
        public string Software_email { get; set; }
    }
}

/*
 * Holds one taxpayer's registration as plain settable properties: identifiers, name, address,
 * situation codes and dates. It has no behaviour, so whatever fills it decides which fields are
 * set. Any field not filled keeps its default: null for text and dates, zero for the numbers.
 */
using System;

namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Entidade
{
    /// <summary>
    /// Answer of the SEFAZ registration query (the first infCad of retConsCad).
    /// </summary>
    public class CadastroContribuinte
    {
        /// <summary>
        /// An int property reads as zero until something sets it, so a zero here cannot be told
        /// apart from a value that was never filled.
        /// </summary>
        public int cStatus { get; set; }
        public string xMotivo { get; set; }
        public string Cnpj { get; set; }
        public string Cpf { get; set; }
        public string Ie { get; set; }
        public string SiglaUF { get; set; }
        public string RazaoSocial { get; set; }
        public string NomeFantasia { get; set; }
        public string Logradouro { get; set; }
        public string Numero { get; set; }
        public string Complemento { get; set; }
        public string Bairro { get; set; }
        public string CodMunicipio { get; set; }
        public string NomeMunicipio { get; set; }
        public string Cep { get; set; }
        public int CodSituacao { get; set; }
        public int IndCredNFe { get; set; }
        public int IndCredCTe { get; set; }
        public string RegimeApuracao { get; set; }
        public string Cnae { get; set; }
        /// <summary>
        /// The three dates are nullable so an absent date stays null instead of becoming
        /// DateTime.MinValue.
        /// </summary>
        public DateTime? DataIniAtividade { get; set; }
        public DateTime? DataUltSituacao { get; set; }
        public DateTime? DataBaixa { get; set; }
        public string IeUnica { get; set; }
        public string IeAtual { get; set; }
    }
}

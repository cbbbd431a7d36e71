/*
 * Holds one printable invoice as plain settable properties with no logic of their own: the issuer
 * block, the taker block under the Cli_ prefix, the RPS and note identifiers, the taxes and
 * totals, and four byte arrays for pictures. Apart from those arrays and Base_CalculoDec, every
 * member is a string, so numbers and dates must be turned into text before they are assigned.
 */
namespace Jalritor.NFS_e.Danfse.ModelView
{
    /// <summary>
    /// One invoice as the DANFSe report shows it (data set dst_danfse): issuer, taker, values and
    /// taxes already formatted for printing, the logos and codes as images.
    /// </summary>
    public class MV_Danfse
    {
        /// <summary>
        /// Image bytes are held as given; nothing here decodes them, checks their size or supplies
        /// a default when one is null.
        /// </summary>
        public byte[] LogoEmpresa { get; set; }
        public byte[] LogoPrefeitura { get; set; }
        public string NumeroRps { get; set; }
        public string SerieRps { get; set; }
        public string NumeroNota { get; set; }
        public string DataEmissao { get; set; }
        public string CodigoVerificacao { get; set; }
        public string NomePrefeitura { get; set; }
        public string SitePrefeitura { get; set; }
        public string NomeFantasia { get; set; }
        public string RazaoSocial { get; set; }
        public string InscricaoEstadual { get; set; }
        public string InscricaoMunicipal { get; set; }
        public string Telefone { get; set; }
        public string Cpf_Cnpj { get; set; }
        public string Endereco { get; set; }
        public string Numero { get; set; }
        public string Bairro { get; set; }
        public string Cep { get; set; }
        public string Municipio { get; set; }
        public string Estado { get; set; }
        public string Email { get; set; }
        public string Site { get; set; }
        /// <summary>
        /// The Cli_ members describe the taker and mirror the issuer members above, with
        /// Cli_Complemento added.
        /// </summary>
        public string Cli_NomeFantasial { get; set; }
        public string Cli_RazaoSocial { get; set; }
        public string Cli_Cpf_Cnpj { get; set; }
        public string Cli_InscricaoMunicipal { get; set; }
        public string Cli_InscricaoEstadual { get; set; }
        public string Cli_Endereco { get; set; }
        public string Cli_Numero { get; set; }
        public string Cli_Complemento { get; set; }
        public string Cli_Bairro { get; set; }
        public string Cli_Cep { get; set; }
        public string Cli_Municipio { get; set; }
        public string Cli_Estado { get; set; }
        public string Cli_Email { get; set; }
        public string Cli_Telefone { get; set; }
        public string Fatura { get; set; }
        /// <summary>
        /// Each tax is text, so nothing here checks that the retentions add up to Total_Retencoes
        /// or that Valor_Liquido follows from Valor_Bruto.
        /// </summary>
        public string Pis { get; set; }
        public string Cofins { get; set; }
        public string Csll { get; set; }
        public string Irrf { get; set; }
        public string Inss { get; set; }
        public string ISSQN_Retido { get; set; }
        public string Outras_Deducoes { get; set; }
        public string Total_Retencoes { get; set; }
        public string Desconto_Condicional { get; set; }
        public string Desconto_Incondicional { get; set; }
        public string Base_Calculo { get; set; }
        /// <summary>
        /// The only numeric member, a decimal copy of the base beside the Base_Calculo text; the
        /// class does not keep the two in step, so whoever fills it sets both.
        /// </summary>
        public decimal Base_CalculoDec { get; set; }
        public string Aliquota { get; set; }
        public string Valor_ISSQN { get; set; }
        public string Valor_Bruto { get; set; }
        public string Valor_Liquido { get; set; }
        public string Outras_Informacoes { get; set; }
        public byte[] QrCode { get; set; }
        public byte[] CodigoBarra { get; set; }
    }
}

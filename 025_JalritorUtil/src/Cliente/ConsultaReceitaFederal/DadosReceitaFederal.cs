/*
 * Holds the company data from a CNPJ lookup as plain strings, one settable property per field, and
 * lists the same fields as an enum in the same order. The enum's members take their values by
 * position, so inserting or reordering a member renumbers every member after it.
 */
namespace Jalritor.Util.Cliente.ConsultaReceitaFederal
{
    /// <summary>
    /// The company data read from the Receita Federal CNPJ page, one property per Coluna.
    /// </summary>
    public class DadosReceitaFederal
    {
        public string RazaoSocial { get; set; }
        public string NomeFantasia { get; set; }
        public string ContatoTelefone { get; set; }
        public string ContatoEmail { get; set; }
        public string EnderecoLogradouro { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string EnderecoBairro { get; set; }
        /// <summary>
        /// As a string, the postal code keeps leading zeros and any hyphen exactly as read.
        /// </summary>
        public string EnderecoCEP { get; set; }
        public string EnderecoCidade { get; set; }
        public string EnderecoEstado { get; set; }
        public string NumeroDaInscricao { get; set; }
        public string MatrizFilial { get; set; }
        public string NaturezaJuridica { get; set; }
        public string SituacaoCadastral { get; set; }
        /// <summary>
        /// The date is kept as the text read, with no parsing or format check.
        /// </summary>
        public string DataSituacaoCadastral { get; set; }
        public string MotivoSituacaoCadastral { get; set; }
        public string AtividadeEconomicaPrimaria { get; set; }
        public string AtividadeEconomicaSecundaria { get; set; }
    }

    /// <summary>
    /// The fields read from the CNPJ page; ConsultaCNPJ reads them in this order.
    /// </summary>
    public enum Coluna
    {
        /// <summary>
        /// RazaoSocial is 0, and each later member is one more, up to AtividadeEconomicaSecundaria
        /// at 18.
        /// </summary>
        RazaoSocial,
        NomeFantasia,
        ContatoTelefone,
        ContatoEmail,
        EnderecoLogradouro,
        EnderecoNumero,
        EnderecoComplemento,
        EnderecoBairro,
        EnderecoCEP,
        EnderecoCidade,
        EnderecoEstado,
        NumeroDaInscricao,
        MatrizFilial,
        NaturezaJuridica,
        SituacaoCadastral,
        DataSituacaoCadastral,
        MotivoSituacaoCadastral,
        AtividadeEconomicaPrimaria,
        AtividadeEconomicaSecundaria
    }
}

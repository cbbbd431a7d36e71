/*
 * Request body for issuing a bank slip, serialized by SerializacaoHelper.JsonSerialize in
 * Sicredi.Boleto.Gerar. Gerar fills the cedente, payer, title, discount, interest and fine fields
 * from the configuration and the domain Boleto.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    class Boleto
    {
        public string agencia { get; set; }

        public string posto { get; set; }

        public string cedente { get; set; }

        /// <summary>
        /// Gerar sets "1" for natural persons and "2" for everything else.
        /// </summary>
        public string tipoPessoa { get; set; }

        public string cpfCnpj { get; set; }

        public string nome { get; set; }

        public string cep { get; set; }

        public string especieDocumento { get; set; }

        public string codigoSacadorAvalista { get; set; }

        public string seuNumero { get; set; }

        /// <summary>
        /// Text produced by FormatHelper.Data from the domain due date.
        /// </summary>
        public string dataVencimento { get; set; }

        public double valor { get; set; }

        /// <summary>
        /// "A" for a fixed discount or no discount, and "B" for a percentage.
        /// </summary>
        public string tipoDesconto { get; set; }

        /// <summary>
        /// Holds an amount or a percentage, depending on tipoDesconto.
        /// </summary>
        public double valorDesconto1 { get; set; }

        public string dataDesconto1 { get; set; }

        public double valorDesconto2 { get; set; }

        public string dataDesconto2 { get; set; }

        public double valorDesconto3 { get; set; }

        public string dataDesconto3 { get; set; }

        public string tipoJuros { get; set; }

        /// <summary>
        /// A daily amount when tipoJuros is "A", and a monthly rate when it is "B".
        /// </summary>
        public double juros { get; set; }

        /// <summary>
        /// Fine percentage. It stays 0 unless the source percentage is positive.
        /// </summary>
        public double multas { get; set; }

        public double descontoAntecipado { get; set; }

        public string mensagem { get; set; }

        public string codigoMensagem { get; set; }

        public string endereco { get; set; }

        public string cidade { get; set; }

        public string uf { get; set; }

        public string telefone { get; set; }

        public string email { get; set; }

        public string informativo { get; set; }

        //Dados do beneficiario final
        public string nomeBeneficiarioFinal { get; set; }

        public string tipoPessoaBeneficiarioFinal { get; set; }

        public string cpfCnpjBeneficiarioFinal { get; set; }

        public string foneBeneficiarioFinal { get; set; }

        public string enderecoBeneficiarioFinal { get; set; }

        public string cepBeneficiarioFinal { get; set; }

        public string cidadeBeneficiarioFinal { get; set; }

        public string ufBeneficiarioFinal { get; set; }

        //Negativador
        public int numDiasNegativacaoAuto { get; set; }

    }
}

/*
 * Carries one slip registration request for Bradesco as a flat record with no nested objects. It
 * holds the beneficiary's document in three parts, the negotiation and product codes, dates as
 * strings, amounts, interest, fine and one discount, the payer's and the guarantor's data, and a
 * registration flag. Numeric types differ by field: counts and codes are int, while money, scaled
 * percentages and the long identifiers are long.
 */
namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
    /// <summary>
    /// Slip registration request, with fields named as the bank's JSON expects. Amounts go in
    /// cents and percentages times 1000, as Boleto.Gerar fills them.
    /// </summary>
    public class Boleto
    {
        /// <summary>
        /// The beneficiary's document is held as three int parts rather than one number. A whole
        /// 14-digit value would not fit int, whose limit is 2,147,483,647.
        /// </summary>
        public int nuCPFCNPJ { get; set; }
        public int filialCPFCNPJ { get; set; }
        public int ctrlCPFCNPJ { get; set; }
        /// <summary>
        /// Held as long, so values above int's 2,147,483,647 are kept whole.
        /// </summary>
        public long nuNegociacao { get; set; }
        public int idProduto { get; set; }
        public string nuCliente { get; set; }
        public string dtEmissaoTitulo { get; set; }
        public string dtVencimentoTitulo { get; set; }
        public int tpVencimento { get; set; }
        /// <summary>
        /// This is in cents as a long, so R$ 1.234,56 goes as 123456. An int would stop at
        /// 2,147,483,647 cents, which is R$ 21.474.836,47.
        /// </summary>
        public long vlNominalTitulo { get; set; }
        public int cdEspecieTitulo { get; set; }
        public long nuTitulo { get; set; }
        public string tpProtestoAutomaticoNegativacao { get; set; }
        public int prazoProtestoAutomaticoNegativacao { get; set; }
        public string cdPagamentoParcial { get; set; }
        public long vlAbatimento { get; set; }
        /// <summary>
        /// The scale is times 1000, so 2% goes as 2000 and 0,033% as 33. The day counts beside
        /// these fields are plain ints and are not scaled.
        /// </summary>
        public long percentualJuros { get; set; }
        public long vlJuros { get; set; }
        public int qtdeDiasJuros { get; set; }
        public long percentualMulta { get; set; }
        public long vlMulta { get; set; }
        public int qtdeDiasMulta { get; set; }
        public long vlDesconto1 { get; set; }
        public long percentualDesconto1 { get; set; }
        /// <summary>
        /// Dates are plain strings, so their format is whatever the filling code writes; nothing
        /// here checks it.
        /// </summary>
        public string dataLimiteDesconto1 { get; set; }
        public string nomePagador { get; set; }
        public string logradouroPagador { get; set; }
        public string nuLogradouroPagador { get; set; }
        public string complementoLogradouroPagador { get; set; }
        /// <summary>
        /// The postal code is split into two ints. As numbers, neither part keeps a leading zero:
        /// 01310 is held as 1310.
        /// </summary>
        public int cepPagador { get; set; }
        public int complementoCepPagador { get; set; }
        public string bairroPagador { get; set; }
        public string municipioPagador { get; set; }
        public string ufPagador { get; set; }
        public int cdIndCpfcnpjPagador { get; set; }
        /// <summary>
        /// Held as long because an 11-digit CPF or a 14-digit CNPJ exceeds int. The guarantor's
        /// number further down is a string instead, so it keeps its leading zeros.
        /// </summary>
        public long nuCpfcnpjPagador { get; set; }
        public string endEletronicoPagador { get; set; }
        public string nomeSacadorAvalista { get; set; }
        public string logradouroSacadorAvalista { get; set; }
        public string nuLogradouroSacadorAvalista { get; set; }
        public int cepSacadorAvalista { get; set; }
        public int complementoCepSacadorAvalista { get; set; }
        public string enderecoSacadorAvalista { get; set; }
        public string bairroSacadorAvalista { get; set; }
        public string municipioSacadorAvalista { get; set; }
        public string ufSacadorAvalista { get; set; }
        public int cdIndCpfcnpjSacadorAvalista { get; set; }
        public string nuCpfcnpjSacadorAvalista { get; set; }
        public int registraTitulo { get; set; }
    }
}

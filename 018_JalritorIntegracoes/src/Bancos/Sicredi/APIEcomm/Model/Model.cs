/*
 * Request and reply shapes for the e-commerce boleto API. JsonHelper serializes and fills them
 * using the property names as JSON field names, hence the lowercase. Request types are built in
 * Boleto or Login from configuration and caller data, and the matching reply types are read back
 * there. Query rows keep amounts and dates as strings, so Consultar converts them, while the
 * emission reply types nossoNumero as an int.
 */
using System;

namespace Jalritor.Integracoes.Bancos.Sicredi.APIEcomm.Model
{
    /// <summary>
    /// https://developer.sicredi.com.br/apis/docs/boleto#autentica%C3%A7%C3%A3o-modelo-de-resposta
    /// </summary>
    internal class AutenticacaoResponse
    {
        /// <summary>
        /// Copied into Autenticacao.ChaveTransacao and later sent as the token header on the boleto
        /// calls.
        /// </summary>
        public string chaveTransacao { get; set; }
        /// <summary>
        /// Parsed by JsonHelper and passed on unchanged as DataExpiracaoChaveTransacao.
        /// </summary>
        public DateTime dataExpiracao { get; set; }
    }

    /// <summary>
    /// https://developer.sicredi.com.br/apis/docs/boleto#inclus%C3%A3o
    /// </summary>
    internal class Boleto
    {
        /// <summary>
        /// Agency, post and beneficiary code come from Configuracao, not from the caller's boleto.
        /// </summary>
        public string agencia { get; set; }
        public string posto { get; set; }
        public string cedente { get; set; }
        /// <summary>
        /// Valores Possíveis (1-CPF,2-CNPJ)
        /// </summary>
        public string tipoPessoa { get; set; }
        /// <summary>
        /// CPF/CNPJ - Chave (Somente Números)
        /// </summary>
        public string cpfCnpj { get; set; }
        /// <summary>
        /// NOME DO Pagador (30 posições)
        /// </summary>
        public string nome { get; set; }
        public string cep { get; set; }
        /// <summary>
        /// Gerar always sends A.
        /// </summary>
        public string especieDocumento { get; set; }
        public string codigoSacadorAvalista { get; set; }
        /// <summary>
        /// Carries the caller's NumeroFinanceiroTitulos as its own reference.
        /// </summary>
        public string seuNumero { get; set; }
        /// <summary>
        /// Text produced by FormatHelper with the SicrediDate format.
        /// </summary>
        public string dataVencimento { get; set; }
        public double valor { get; set; }
        /// <summary>
        /// A for value-based or no discount, B for percentage.
        /// </summary>
        public string tipoDesconto { get; set; }
        /// <summary>
        /// An amount under tipoDesconto A, a percentage under B, valid until dataDesconto1.
        /// </summary>
        public double valorDesconto1 { get; set; }
        public string dataDesconto1 { get; set; }
        public double valorDesconto2 { get; set; }
        public string dataDesconto2 { get; set; }
        public double valorDesconto3 { get; set; }
        public string dataDesconto3 { get; set; }
        /// <summary>
        /// A pairs juros with a daily amount, or 0 when exempt; B pairs it with a monthly
        /// percentage.
        /// </summary>
        public string tipoJuros { get; set; }
        public double juros { get; set; }
        /// <summary>
        /// Fine percentage; 0 when the caller gave none.
        /// </summary>
        public double multas { get; set; }
        /// <summary>
        /// Daily early-payment discount, computed in Gerar from the percentage over 30 days.
        /// </summary>
        public double descontoAntecipado { get; set; }
        public string mensagem { get; set; }
        public string codigoMensagem { get; set; }
        public string endereco { get; set; }
        public string cidade { get; set; }
        public string uf { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
        public string informativo { get; set; }
        public string nomeBeneficiarioFinal { get; set; }
        /// <summary>
        /// Valores Possíveis (1-CPF,2-CNPJ,3-Nao Informado)
        /// </summary>
        public string tipoPessoaBeneficiarioFinal { get; set; }
        /// <summary>
        /// CPF/CNPJ Beneficiario Final(Somente Números)
        /// </summary>
        public string cpfCnpjBeneficiarioFinal { get; set; }
        public string foneBeneficiarioFinal { get; set; }
        public string enderecoBeneficiarioFinal { get; set; }
        public string cepBeneficiarioFinal { get; set; }
        public string cidadeBeneficiarioFinal { get; set; }
        public string ufBeneficiarioFinal { get; set; }
        public int numDiasNegativacaoAuto { get; set; }
    }

    /// <summary>
    /// Emission reply; Gerar reads only linhaDigitavel, codigoBarra, qrCode and nossoNumero from
    /// it.
    /// </summary>
    internal class BoletoResponse
    {
        public string linhaDigitavel { get; set; }
        public string codigoBanco { get; set; }
        public string nomeBeneficiario { get; set; }
        public string enderecoBeneficiario { get; set; }
        public string cpfCnpjBeneficiario { get; set; }
        public string cooperativaBeneficiario { get; set; }
        public string postoBeneficiario { get; set; }
        public string codigoBeneficiario { get; set; }
        public string dataDocumento { get; set; }
        public string seuNumero { get; set; }
        public string especieDocumento { get; set; }
        public string aceite { get; set; }
        public string dataProcessamento { get; set; }
        /// <summary>
        /// An int, so Gerar turns it into text with ToString.
        /// </summary>
        public int nossoNumero { get; set; }
        public string especie { get; set; }
        public double valorDocumento { get; set; }
        public string dataVencimento { get; set; }
        public string nomePagador { get; set; }
        public string cpfCnpjPagador { get; set; }
        public string enderecoPagador { get; set; }
        public string dataLimiteDesconto { get; set; }
        public double valorDesconto { get; set; }
        public double jurosMulta { get; set; }
        public string instrucao { get; set; }
        public string informativo { get; set; }
        public string codigoBarra { get; set; }
        public string codigoBeneficiarioFinal { get; set; }
        public string txid { get; set; }
        public string qrCode { get; set; }
    }

    /// <summary>
    /// Cancellation request body; only agency, post, beneficiary code and nossoNumero are settable.
    /// </summary>
    internal class ComandoInstrucaoPedidoBaixa
    {
        public string agencia { get; set; }
        public string posto { get; set; }
        public string cedente { get; set; }
        public string nossoNumero { get; set; }
        /// <summary>
        /// Getter-only and constant, so every instance asks for a write-off.
        /// </summary>
        public string instrucaoComando
        {
            get
            {
                return "PEDIDO_BAIXA";
            }
        }
        /// <summary>
        /// Always null, so no complement accompanies the instruction.
        /// </summary>
        public object complementoInstrucao
        {
            get
            {
                return null;
            }
        }
    }

    /// <summary>
    /// Cancelar deserializes the instruction reply into this code, message and parameter shape.
    /// </summary>
    internal class ComandoInstrucaoResponse
    {
        public string codigo { get; set; }
        public string mensagem { get; set; }
        public string parametro { get; set; }
    }

    /// <summary>
    /// One query row, with amounts and dates kept as text for Consultar to convert.
    /// </summary>
    internal class ConsultaResponse
    {
        public string seuNumero { get; set; }
        public string nossoNumero { get; set; }
        public string nomePagador { get; set; }
        public string valor { get; set; }
        public string valorLiquidado { get; set; }
        public string dataEmissao { get; set; }
        public string dataVencimento { get; set; }
        public string dataLiquidacao { get; set; }
        public string situacao { get; set; }
    }
}

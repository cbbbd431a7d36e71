/*
 * Data shapes for the BB slip API. Boleto is the registration request, with Desconto, JurosMora,
 * Multa, Pagador and BeneficiarioFinal as its nested parts. BoletoResponse, with its QrCode, is
 * the answer, and Error with its Erro list reads a failed answer. The types hold no logic: amounts
 * are decimal, dates and codes that may carry letters are strings, and numeric codes are int.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.BB.Model
{
    /// <summary>
    /// Registration request of a slip, as Boleto.Gerar fills it; dates go as the text
    /// FormatHelper.Data gives.
    /// </summary>
    public class Boleto
    {
        public int numeroConvenio { get; set; }
        public int numeroCarteira { get; set; }
        public int numeroVariacaoCarteira { get; set; }
        public int codigoModalidade { get; set; }
        public string dataEmissao { get; set; }
        public string dataVencimento { get; set; }
        public decimal valorOriginal { get; set; }
        public decimal valorAbatimento { get; set; }
        public int quantidadeDiasProtesto { get; set; }
        public int quantidadeDiasNegativacao { get; set; }
        public int orgaoNegativador { get; set; }
        public string codigoAceite { get; set; }
        public int codigoTipoTitulo { get; set; }
        public string descricaoTipoTitulo { get; set; }
        public string indicadorPermissaoRecebimentoParcial { get; set; }
        public string numeroTituloBeneficiario { get; set; }
        public string campoUtilizacaoBeneficiario { get; set; }
        public string numeroTituloCliente { get; set; }
        public string mensagemBloquetoOcorrencia { get; set; }
        /// <summary>
        /// Desconto, JurosMora and Multa each carry a tipo code plus both a percentage and a value
        /// field, so one shape serves both the percent and the fixed-amount forms.
        /// </summary>
        public Desconto desconto { get; set; }
        public JurosMora jurosMora { get; set; }
        public Multa multa { get; set; }
        public Pagador pagador { get; set; }
        public BeneficiarioFinal beneficiarioFinal { get; set; }
        public string indicadorPix { get; set; }
    }

    public class Desconto
    {
        public int tipo { get; set; }
        public string dataExpiracao { get; set; }
        public decimal porcentagem { get; set; }
        public decimal valor { get; set; }
    }

    public class Multa
    {
        public int tipo { get; set; }
        public string data { get; set; }
        public decimal porcentagem { get; set; }
        public decimal valor { get; set; }
    }

    public class Pagador
    {
        public int tipoInscricao { get; set; }
        /// <summary>
        /// Held as a long because an inscription number of eleven or more digits is beyond the
        /// ten-digit range of an int.
        /// </summary>
        public long numeroInscricao { get; set; }
        public string nome { get; set; }
        public string endereco { get; set; }
        /// <summary>
        /// As an int, a CEP starting with 0 keeps no leading zero, e.g. 01234-567 is held as
        /// 1234567.
        /// </summary>
        public int cep { get; set; }
        public string cidade { get; set; }
        public string bairro { get; set; }
        public string uf { get; set; }
        public string telefone { get; set; }
    }

    /// <summary>
    /// The guarantor (sacador avalista) of the slip.
    /// </summary>
    public class BeneficiarioFinal
    {
        public int tipoInscricao { get; set; }
        public long numeroInscricao { get; set; }
        public string nome { get; set; }
    }

    /// <summary>
    /// Answer of the registration: the digitable line, the bar code and the Pix QR code.
    /// </summary>
    public class BoletoResponse
    {
        public string numero { get; set; }
        public string linhaDigitavel { get; set; }
        public string codigoBarraNumerico { get; set; }
        public QrCode qrCode { get; set; }
    }

    public class QrCode
    {
        public string url { get; set; }
        public string txId { get; set; }
        public string emv { get; set; }
    }

    public class JurosMora
    {
        public int tipo { get; set; }
        public decimal porcentagem { get; set; }
        public decimal valor { get; set; }
    }

    /// <summary>
    /// Body of a failed answer, with one Erro per problem reported.
    /// </summary>
    public class Error
    {
        public List<Erro> erros { get; set; }
    }

    /// <summary>
    /// One error of the API's answer; the registration answers with codigo and mensagem, the
    /// lookup with codigoMensagem and textoMensagem.
    /// </summary>
    public class Erro
    {
        public string codigo { get; set; }
        public string mensagem { get; set; }
        public string codigoMensagem { get; set; }
        public string textoMensagem { get; set; }
    }
}

/*
 * Emission response deserialized by Sicredi.Boleto.Gerar. Gerar copies only linhaDigitavel,
 * codigoBarra, qrCode and nossoNumero onto the domain Boleto.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    class BoletoResponse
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
        /// An integer here; Gerar stores it on the domain Boleto as text.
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

        /// <summary>
        /// Copied into the domain Boleto's CodigoBarras.
        /// </summary>
        public string codigoBarra { get; set; }

        public string codigoBeneficiarioFinal { get; set; }

        public string txid { get; set; }

        /// <summary>
        /// Copied into the domain Boleto's QRCodePIX.
        /// </summary>
        public string qrCode { get; set; }

    }
}

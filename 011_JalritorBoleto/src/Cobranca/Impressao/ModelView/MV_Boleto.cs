/*
 * Carries the values a printed bill shows: bank number and logo, beneficiary and payer details,
 * document dates and numbers, amounts, instructions, messages, digitable line, barcode and
 * installment position. It has only auto-properties with no logic or checks, so every value must
 * be set before use. Unset dates stay DateTime.MinValue, amounts and installment numbers stay
 * zero, and strings stay null.
 */
using System;

namespace Jalritor.Boleto.Cobranca.Impressao.ModelView
{
    class MV_Boleto
    {
        public string LogoBanco { get; set; }
        public string NumeroBanco { get; set; }
        public string LocalPagamento { get; set; }
        public string Beneficiario { get; set; }
        public DateTime DataDocumento { get; set; }
        public string NumeroDocumento { get; set; }
        public string EspeciaDocumento { get; set; }
        public string Aceite { get; set; }
        public DateTime DataProcessamento { get; set; }
        public string UsoBanco { get; set; }
        public string Carteira { get; set; }
        public decimal Valor { get; set; }
        public DateTime DataVencimento { get; set; }
        public string AgenciaBeneficiario { get; set; }
        public string NossoNumero { get; set; }
        public decimal ValorDocumento { get; set; }
        public decimal ValorAbatimento { get; set; }
        public string Instrucoes { get; set; }
        public string Mensagem { get; set; }
        public string Pagador_Nome { get; set; }
        public string Pagador_Endereco { get; set; }
        public string Pagador_Bairro { get; set; }
        public string Pagador_CPFCNPJ { get; set; }
        public string Pagador_CEP { get; set; }
        public string Pagador_Cidade { get; set; }
        public string Pagador_Estado { get; set; }
        public string Avalista { get; set; }
        public string LinhaDigitavel { get; set; }
        public string CodigoBarras { get; set; }
        /// <summary>
        /// Nothing here ties Parcela to TotalParcelas or keeps it within that count.
        /// </summary>
        public int Parcela { get; set; }
        public int TotalParcelas { get; set; }
    }
}

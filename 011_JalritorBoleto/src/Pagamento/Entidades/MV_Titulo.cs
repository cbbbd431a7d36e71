/*
 * Holds one bill or PIX payment to be remitted: supplier, barcode, due and payment dates, and
 * amounts. It also has the nullable payment-form fields that the remittance layout reads to choose
 * the batch and segments for it.
 */
using Jalritor.Boleto.Pagamento.UtilPagamento;
using System;

namespace Jalritor.Boleto.Pagamento.Entidades
{
    public class MV_Titulo
    {
        public int Cod { get; set; }
        public string NumeroSequencia { get; set; }
        public string CodigoBarras { get; set; }
        public string FornecedorNome_ { get; set; }
        /// <summary>
        /// Reading strips every &amp; from the stored name. FornecedorNome_ must be set first,
        /// since Replace is called on it.
        /// </summary>
        public string FornecedorNome { get { return FornecedorNome_.Replace("&", ""); } set { FornecedorNome_ = value; } }
        public string FornecedorCNPJCPF { get; set; }
        public DateTime DataVencimento { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal ValorTitulo { get; set; }
        public decimal ValorDesconto { get; set; }
        public decimal ValorAcrescimo { get; set; }

        public DateTime DataPagamento {get; set; }
        public decimal ValorPagamento { get; set; }
        /// <summary>
        /// These enums are nullable. A comparison with a specific value is false when they are
        /// unset, so an unset FormaLancamento sends the title to the barcode-based groups.
        /// </summary>
        public FormatoPagamento? FormatoPagamento { get; set; }
        public TipoCodigoBarrasPagamento? TipoCodigoBarrasPagamento { get; set; }
        public String PixPagamento { get; set; }

        public FormaLancamento? FormaLancamento { get; set; }

        public TipoChavePIX? TipoChavePIX { get; set; }
    }
}

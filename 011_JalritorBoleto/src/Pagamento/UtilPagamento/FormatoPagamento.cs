/*
 * Payment format with explicit values: 0 for barcode and 1 for PIX.
 */
using System.ComponentModel;

namespace Jalritor.Boleto.Pagamento.UtilPagamento
{
    public enum FormatoPagamento
    {
        [Description("Código Barras ")]
        CodigoBarras = 0,
        [Description("PIX")]
        Pix = 1
    }
}

/*
 * How a payment transaction is processed: through TEF or through a POS or Pix terminal.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoTransacaoFormaPagamento
    {
        [Description("TEF")]
        TEF = 1,

        [Description("POS/Pix")]
        POSPix = 2
    }
}

/*
 * Card type: credit is 0, and thus the default, and debit is 1.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoCartao
    {
        [Description("Crédito")]
        Credito = 0,

        [Description("Débito")]
        Debito = 1,
    }
}

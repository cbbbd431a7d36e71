using System.ComponentModel;

namespace Jalritor.Integracoes.POS.VeroBanrisul
{
    /// <summary>
    /// Payment method of a Vero terminal transaction; the description is the method code the API
    /// takes.
    /// </summary>
    public enum MetodoPagamentoVeroBanri
    {
        [Description("CREDIT_1X")]
        CREDIT_1X,
        [Description("CREDIT_NX_STORE")]
        CREDIT_NX_STORE,
        [Description("CREDIT_NX_ISSUER")]
        CREDIT_NX_ISSUER,
        [Description("DEBIT_UNDEFINED")]
        DEBIT_UNDEFINED,
        [Description("QRCODE_VERO_X")]
        QRCODE_VERO_X
    }
}

using System.ComponentModel;

namespace Jalritor.Boleto.Pagamento.UtilPagamento
{
    /// <summary>
    /// Formato de lançamento dos registros do arquivo de PIX
    /// </summary>
    // 45 é PIX Transferência
    // 47 é PIX QRCode
    public enum FormaLancamento
    {
        /// <summary>
        /// The numeric value is the code written into the PIX file.
        /// </summary>
        [Description("45 - PIX Transferência")]
        PIXTransferencia = 45,
        [Description("47 - PIX QRCode")]
        PIXQRCode = 47
    }
}

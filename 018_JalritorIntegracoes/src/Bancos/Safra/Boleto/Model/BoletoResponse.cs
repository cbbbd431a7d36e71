/*
 * Shape the success response is read into; Emitir uses only data.numero, padded to nine digits,
 * and data.codigoBarras.
 */
namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class BoletoResponse
    {
        public Data data { get; set; }
    }

    public sealed class Data
    {
        public int numero { get; set; }
        public string numeroCliente { get; set; }
        public string codigoBarras { get; set; }
        public string indicadorBaseCentral { get; set; }
    }
}

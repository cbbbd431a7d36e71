/*
 * Fields read from Santander's reply after a slip is registered.
 */
namespace Jalritor.Integracoes.Bancos.Santander.Model
{
    class BankSlipsResponse
    {
        public string digitableLine { get; set; }
        public string barcode { get; set; }
        public string bankNumber { get; set; }
        public string qrCodePix { get; set; }
    }
}

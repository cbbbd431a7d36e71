/*
 * Holds a queried boleto's barcode, typed line, nosso número and Pix QR code, all as strings.
 */
namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    public class ConsultaBoletoResponse
    {
        public string codBarras { get; set; }
        public string linhaDigitavel { get; set; }
        public string nossoNumero { get; set; }
        public string qrCodePix { get; set; }
    }
}

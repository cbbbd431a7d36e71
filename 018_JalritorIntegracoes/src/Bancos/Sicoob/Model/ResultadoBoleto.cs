/*
 * Carries the result of a Sicoob boleto: nossoNumero as an int and the three other values as
 * strings.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class ResultadoBoleto
    {
        public int nossoNumero { get; set; }
        public string codigoBarras { get; set; }
        public string linhaDigitavel { get; set; }
        public string qrCode { get; set; }
    }
}

/*
 * Registration response. Gerar copies resultado into the boleto, storing nossoNumero as its text
 * and qrCode only when PIX is enabled.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
	public class BoletoResponse
	{
		public Resultado resultado { get; set; }
	}

	public class Resultado
	{
		public int nossoNumero { get; set; }
		public string codigoBarras { get; set; }
		public string linhaDigitavel { get; set; }
		public string qrCode{ get; set; }
	}
}

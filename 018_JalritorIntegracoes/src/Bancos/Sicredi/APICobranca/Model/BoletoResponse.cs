/*
 * Reply to boleto creation. Gerar copies linhaDigitavel, codigoBarras, qrCode and nossoNumero onto
 * the internal boleto.
 */
using System;

namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model
{
	class BoletoResponse
	{
		public String txid { get; set; }
		public String qrCode { get; set; }
		public String linhaDigitavel { get; set; }
		public String codigoBarras { get; set; }
		public String cooperativa { get; set; }
		public String posto { get; set; }
		public String nossoNumero { get; set; }
    }
}

/*
 * Holds one record per CFOP string with eight decimal amounts, preset to record code "22" and
 * section code "01". It parallels the "23" record but carries ValorImpostoCreditado and an extra
 * ValorImpostoDIFAL, and has no Brancos field.
 */
using System;

namespace Jalritor.DIME.Entidade
{
	public class ValoresFiscaisEntrada
	{
		#region Construtor
		public ValoresFiscaisEntrada()
		{
			Registro = "22";
			Quadro = "01";
		}
		#endregion
		#region Properties
		public String Registro { get; set; }
		public String Quadro { get; set; }
		public String CFOP { get; set; }
		public Decimal ValorContabil { get; set; }
		public Decimal ValorBaseCalculo { get; set; }
		public Decimal ValorImpostoCreditado { get; set; }
		public Decimal ValorIsentas { get; set; }
		public Decimal ValorOutras { get; set; }
		public Decimal ValorBaseCalculoImpostoRetido { get; set; }
		public Decimal ValorImpostoRetido { get; set; }
		public Decimal ValorImpostoDIFAL { get; set; }
		#endregion
	}
}

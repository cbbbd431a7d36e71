/*
 * Holds one record per CFOP string with seven decimal amounts, preset to record code "23" and
 * section code "02", plus a Brancos filler.
 */
using System;

namespace Jalritor.DIME.Entidade
{
	public class ValoresFiscaisSaida
	{
		#region Properties
		private String _brancos;
		#endregion
		#region Construtor
		public ValoresFiscaisSaida()
		{
			Registro = "23";
			Quadro = "02";
		}
		#endregion
		#region Properties
		public String Registro { get; set; }
		public String Quadro { get; set; }
		public String CFOP { get; set; }
		public Decimal ValorContabil { get; set; }
		public Decimal ValorBaseCalculo { get; set; }
		public Decimal ValorImpostoDebitado { get; set; }
		public Decimal ValorIsentas { get; set; }
		public Decimal ValorOutras { get; set; }
		public Decimal ValorBaseCalculoImpostoRetido { get; set; }
		public Decimal ValorImpostoRetido { get; set; }
		/// <summary>
		/// The setter ignores the assigned value and always stores the same run of zeros; until
		/// some assignment happens, the getter returns null.
		/// </summary>
		public String Brancos { get => _brancos; set => _brancos = "00000000000000000"; }
		#endregion
	}
}

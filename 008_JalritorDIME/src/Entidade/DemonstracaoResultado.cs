/*
 * Carries one item-and-value line; the constructor fixes both the record and section codes to
 * "83", and Item and Valor start at zero.
 */
using System;


namespace Jalritor.DIME.Entidade
{
	public class DemonstracaoResultado
	{
		#region Construtor
		public DemonstracaoResultado()
		{
			Registro = "83";
			Quadro = "83";
		}
		#endregion
		#region Properties
		public String Registro { get; set; }
		public String Quadro { get; set; }
		public Int32 Item { get; set; }
		public Decimal Valor { get; set; }
		#endregion

	}
}

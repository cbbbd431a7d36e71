/*
 * Holds one item number and decimal amount; the constructor tags it with record and section code
 * "84", and callers set Item and Valor.
 */
using System;

namespace Jalritor.DIME.Entidade
{
	public class DetalhamentoDespesas
	{
		#region Construtor
		public DetalhamentoDespesas()
		{
			Registro = "84";
			Quadro = "84";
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

/*
 * Single item-and-amount record whose record and section codes are fixed to "82" when it is
 * constructed.
 */
using System;

namespace Jalritor.DIME.Entidade
{
	public class Passivo
	{
		#region Construtor
		public Passivo()
		{
			Registro = "82";
			Quadro = "82";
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

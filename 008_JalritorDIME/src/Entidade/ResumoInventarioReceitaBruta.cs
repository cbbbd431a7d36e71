/*
 * Holds one Item number and decimal Valor, with both record and section codes set to "80" by the
 * constructor and left settable.
 */
using System;
namespace Jalritor.DIME.Entidade
{
	public class ResumoInventarioReceitaBruta
	{
		#region Construtor
		public ResumoInventarioReceitaBruta()
		{
			Registro = "80";
			Quadro = "80";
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

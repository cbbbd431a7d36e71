/*
 * Item-and-amount record whose constructor presets record code "24" and section code "03"; Item
 * and Valor default to zero.
 */
using System;


namespace Jalritor.DIME.Entidade
{
	public class ResumoValoresFiscais
	{
		#region Construtor
		public ResumoValoresFiscais()
		{
			Registro = "24";
			Quadro = "03";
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

/*
 * Item-and-amount record that the constructor tags with record code "26" and section code "05",
 * both two-digit strings so leading zeros are kept.
 */
using System;


namespace Jalritor.DIME.Entidade
{
	public class ResumoApuracaoCreditos
	{
		#region Construtor
		public ResumoApuracaoCreditos()
		{
			Registro = "26";
			Quadro = "05";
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

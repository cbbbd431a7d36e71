/*
 * Item-and-amount record tagged with record code "25" and section code "04"; the codes are
 * strings, so the leading zero is kept.
 */
using System;

namespace Jalritor.DIME.Entidade
{
	public class ResumoApuracaoDebitos
	{
		#region Construtor
		public ResumoApuracaoDebitos()
		{
			Registro = "25";
			Quadro = "04";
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

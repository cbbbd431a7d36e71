/*
 * Holds one record keyed by the SiglaEstado string, with record and section code "50" preset.
 * Unlike the "49" record, its book value and calculation base are split into separate Contribuinte
 * and NaoContribuinte amounts.
 */
using System;


namespace Jalritor.DIME.Entidade
{
	public class SaidasUnidadeFederacao
	{
		#region Construtor
		public SaidasUnidadeFederacao()
		{
			Registro = "50";
			Quadro = "50";
		}
		#endregion
		#region Properties
		public String Registro { get; set; }
		public String Quadro { get; set; }
		public String SiglaEstado { get; set; }
		public Decimal ValorContabilNaoContribuinte { get; set; }
		public Decimal ValorContabilContribuinte { get; set; }
		public Decimal ValorBaseCalculoNaoContribuinte { get; set; }
		public Decimal ValorBaseCalculoContribuinte { get; set; }
		public Decimal ValorOutras { get; set; }
		public Decimal ValorICMSSubstituicaoTributaria { get; set; }
		#endregion

	}
}

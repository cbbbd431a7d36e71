/*
 * Represents one record keyed by the SiglaEstado string, with record and section code "49" set in
 * the constructor and five decimal amounts that start at zero.
 */
using System;

namespace Jalritor.DIME.Entidade
{
	public class EntradasUnidadeFederacao
	{
		#region Construtor
		public EntradasUnidadeFederacao()
		{
			Registro = "49";
			Quadro = "49";
		}
		#endregion
		#region Properties
		public String Registro { get; set; }
		public String Quadro { get; set; }
		public String SiglaEstado { get; set; }
		public Decimal ValorContabil { get; set; }
		public Decimal ValorBaseCalculo { get; set; }
		public Decimal ValorOutras { get; set; }
		public Decimal ValorPetroleoEnergiaEletrica { get; set; }
		public Decimal ValorICMSSubstituicaoTributaria { get; set; }
		#endregion
	}
}

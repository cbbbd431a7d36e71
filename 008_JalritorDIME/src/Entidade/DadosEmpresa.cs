/*
 * Holds one company data record as plain settable properties. The constructor presets the record
 * and section codes and several flags, so a new instance starts from fixed values rather than
 * zeros.
 */
using System;


namespace Jalritor.DIME.Entidade
{
	public class DadosEmpresa
	{
		#region Construtor
		/// <summary>
		/// Only these eight properties get defaults. The other strings start null and the other
		/// Int32 values start at 0 until a caller sets them.
		/// </summary>
		public DadosEmpresa()
		{
			Registro = "21";
			Quadro = "00";
			PorteEmpresa = 1;
			ApuracaoCentralizada = 1;
			PossuiCreditoPresumido = 1;
			PossuiCreditoIncentivoFiscal = 1;
			Movimento = 1;
			QuantidadeTrabalhadores = "1";
		}
		#endregion
		#region Properties
		public String Registro { get; set; }
		public String Quadro { get; set; }
		public String NumeroInscricao { get; set; }
		public String NomeContribuinte { get; set; }
		public String PeriodoReferencia { get; set; }
		public Int32 TipoDeclaracao { get; set; }
		public Int32 RegimeApuracao { get; set; }
		public Int32 ApuracaoConsolidada { get; set; }
		public Int32 TransferenciaCreditosPeriodo { get; set; }
		public Int32 Substitutotributario { get; set; }
		public Int32 PossuiEscritaContabil { get; set; }
		public Int32 PorteEmpresa { get; set; }
		public Int32 ApuracaoCentralizada { get; set; }
		public Int32 PossuiCreditoPresumido { get; set; }
		public Int32 PossuiCreditoIncentivoFiscal { get; set; }
		public Int32 Movimento { get; set; }
		public String QuantidadeTrabalhadores { get; set; }
		#endregion

	}
}

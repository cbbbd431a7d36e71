/*
 * Holds one company's TAB_ICMSTApuracao figures for one AnoMes, with its adjustment rows and the
 * TAB_ICMSubApuracao rows below it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMSTApuracao
	{
		public TAB_ICMSTApuracao()
		{
			// Both collections start empty, so a new assessment can take children before it is
			// saved.
			this.TAB_ICMSTApuracaoAjustes = new HashSet<TAB_ICMSTApuracaoAjustes>();
			this.TAB_ICMSubApuracao = new HashSet<TAB_ICMSubApuracao>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// All twelve amounts are nullable; a missing value is stored as null, not 0.
		/// </summary>
		public decimal? ValorSaldoCredorAnterior { get; set; }
		public decimal? ValorDevolucao { get; set; }
		public decimal? ValorRessarcimento { get; set; }
		public decimal? ValorOutrosCreditos { get; set; }
		public decimal? ValorAjusteCreditos { get; set; }
		public decimal? ValorRetencao { get; set; }
		public decimal? ValorOutrosDebitos { get; set; }
		public decimal? ValorAjustesDebitos { get; set; }
		public decimal? ValorSaldoDevedorAntesDeducoes { get; set; }
		public decimal? ValorDeducoes { get; set; }
		public decimal? ValorIcmsSTRecolher { get; set; }
		public decimal? ValorSaldoCredorTransportar { get; set; }
		/// <summary>
		/// CodEmpresas and AnoMes are both required, so every row names a company and a period.
		/// </summary>
		public int CodEmpresas { get; set; }
		public int AnoMes { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_ICMSTApuracaoAjustes> TAB_ICMSTApuracaoAjustes { get; set; }
		public virtual ICollection<TAB_ICMSubApuracao> TAB_ICMSubApuracao { get; set; }
	}
}

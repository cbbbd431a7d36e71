/*
 * Holds one sub-assessment with its debit, credit, balance and amount-due totals, optionally under
 * a TAB_ICMSTApuracao, and the adjustment rows below it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMSubApuracao
	{
		public TAB_ICMSubApuracao()
		{
			// Starts empty, so adjustments can be added before saving.
			this.TAB_ICMSubApuracaoAjustes = new HashSet<TAB_ICMSubApuracaoAjustes>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// All eleven amounts are nullable.
		/// </summary>
		public decimal? ValorTotalDebitos { get; set; }
		public decimal? ValorTotalAjusteDebitos { get; set; }
		public decimal? ValorEstornoCreditos { get; set; }
		public decimal? ValorTotalCreditos { get; set; }
		public decimal? ValorTotalAjusteCreditos { get; set; }
		public decimal? ValorEstornoDebitos { get; set; }
		public decimal? ValorSaldoCredorAnterior { get; set; }
		public decimal? ValorSaldoDevedorApurado { get; set; }
		public decimal? ValorTotalDeducoes { get; set; }
		public decimal? ValorICMSRecolher { get; set; }
		public decimal? ValorSaldoCredorTransportar { get; set; }
		/// <summary>
		/// Nullable, unlike the adjustment rows' keys, so a sub-assessment may stand without a
		/// parent.
		/// </summary>
		public int? CodICMSTApuracao { get; set; }

		public virtual TAB_ICMSTApuracao TAB_ICMSTApuracao { get; set; }
		public virtual ICollection<TAB_ICMSubApuracaoAjustes> TAB_ICMSubApuracaoAjustes { get; set; }
	}
}

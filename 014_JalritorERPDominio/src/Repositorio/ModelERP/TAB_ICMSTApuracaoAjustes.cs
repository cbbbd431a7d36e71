/*
 * Holds one adjustment value under a TAB_ICMSTApuracao, which every row must name, since
 * CodICMSTApuracao is not nullable.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMSTApuracaoAjustes
	{
		public int Cod { get; set; }
		public decimal? ValorAjuste { get; set; }
		public int CodICMSTApuracao { get; set; }

		public virtual TAB_ICMSTApuracao TAB_ICMSTApuracao { get; set; }
	}
}

/*
 * Holds one document's adjusted value and quantity under a TAB_ICMSubApuracaoAjustes row, the
 * lowest level of the sub-assessment chain.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMSubApuracaoDocumentos
	{
		public int Cod { get; set; }
		public decimal? ValorAjuste { get; set; }
		public decimal? Quantidade { get; set; }
		public int CodICMSubApuracaoAjustes { get; set; }

		public virtual TAB_ICMSubApuracaoAjustes TAB_ICMSubApuracaoAjustes { get; set; }
	}
}

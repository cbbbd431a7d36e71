/*
 * Holds one adjustment value of a TAB_ICMSubApuracao, which it must name, and the document rows
 * that detail it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMSubApuracaoAjustes
	{
		public TAB_ICMSubApuracaoAjustes()
		{
			// Starts empty, so documents can be added before saving.
			this.TAB_ICMSubApuracaoDocumentos = new HashSet<TAB_ICMSubApuracaoDocumentos>();
		}

		public int Cod { get; set; }
		public decimal? ValorAjuste { get; set; }
		public int CodICMSubApuracao { get; set; }

		public virtual TAB_ICMSubApuracao TAB_ICMSubApuracao { get; set; }
		public virtual ICollection<TAB_ICMSubApuracaoDocumentos> TAB_ICMSubApuracaoDocumentos { get; set; }
	}
}

// Entity class written from its map (TAB_ICMApuracaoAjustesDocumentosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMApuracaoAjustesDocumentos
	{
		public int Cod { get; set; }
		public decimal? ValorAjuste { get; set; }
		public int CodICMApuracaoAjuste { get; set; }

		public virtual TAB_ICMApuracaoAjustes TAB_ICMApuracaoAjustes { get; set; }
	}
}

// Entity class written from its map (TAB_ICMGuiasDocumentosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMGuiasDocumentos
	{
		public int? CodICMGuias { get; set; }
		public int? CodNotas { get; set; }
		public int Cod { get; set; }

		public virtual TAB_ICMGuias TAB_ICMGuias { get; set; }
		public virtual TAB_Notas TAB_Notas { get; set; }
	}
}

/*
 * Entity Framework row holding a Cod, an optional CodUsuarios and virtual references to one
 * TAB_Produtos and one TAB_Usuarios.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosAgrotoxicos
	{
		public int Cod { get; set; }
		public int? CodUsuarios { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}

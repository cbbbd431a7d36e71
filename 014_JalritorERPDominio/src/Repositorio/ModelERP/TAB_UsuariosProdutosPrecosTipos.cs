/*
 * Entity linking a TAB_ProdutosPrecosTipos row to a user or a user group. Both of those keys are
 * nullable while CodProdutosPrecosTipos is required, and each link has a virtual navigation
 * property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_UsuariosProdutosPrecosTipos
	{
		public int Cod { get; set; }
		public int? CodUsuariosGrupos { get; set; }
		public int? CodUsuarios { get; set; }
		public int CodProdutosPrecosTipos { get; set; }

		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
	}
}

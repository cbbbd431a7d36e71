/*
 * Entity linking a required user, and optionally a user group, to a
 * crm_TAB_BibliotecaConteudoStatus row. Its integer columns carry the key values behind the three
 * virtual navigation properties, and CodUsuariosGrupos is int? so the group may be absent.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_UsuariosBibliotecaConteudoStatusCRM
	{
		public int Cod { get; set; }
		public int? CodUsuariosGrupos { get; set; }
		public int CodUsuarios { get; set; }
		public int CodBibliotecaConteudoStatus { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_BibliotecaConteudoStatus crm_TAB_BibliotecaConteudoStatus { get; set; }
	}
}

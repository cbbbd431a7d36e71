/*
 * Links two ERP users, CodUsuarios and CodUsuariosCRM, plus an optional user group. The two user
 * navigations share the type TAB_Usuarios, so they are separate relationships to the same table.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_UsuariosCRM
	{
		public int Cod { get; set; }
		public int? CodUsuariosGrupos { get; set; }
		public int CodUsuarios { get; set; }
		public int CodUsuariosCRM { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Usuarios TAB_Usuarios_CRM { get; set; }
	}
}

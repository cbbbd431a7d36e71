/*
 * Entity linking a user to a TAB_Menu entry. Both keys are required and there is no group column,
 * so menu rows exist per user only.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_UsuariosMenu
	{
		public int CodUsuarios { get; set; }
		public int CodMenu { get; set; }
		public int Cod { get; set; }

		public virtual TAB_Menu TAB_Menu { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}

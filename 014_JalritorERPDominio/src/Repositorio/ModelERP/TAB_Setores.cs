/*
 * Entity Framework entity for a sector, holding the contracts and user-sector links that refer to
 * it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Setores
	{
		public TAB_Setores()
		{
			// Both sets start empty on a new instance.
			this.TAB_Contratos = new HashSet<TAB_Contratos>();
			this.TAB_UsuariosSetores = new HashSet<TAB_UsuariosSetores>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
		public virtual ICollection<TAB_UsuariosSetores> TAB_UsuariosSetores { get; set; }
	}
}

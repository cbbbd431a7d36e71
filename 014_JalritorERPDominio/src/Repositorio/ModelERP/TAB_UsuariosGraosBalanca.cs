/*
 * Entity pairing a user with a TAB_GraosBalanca row. Both keys are non-nullable, and each has a
 * virtual navigation property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_UsuariosGraosBalanca
	{
		public int Cod { get; set; }
		public int CodGraosBalanca { get; set; }
		public int CodUsuarios { get; set; }

		public virtual TAB_GraosBalanca TAB_GraosBalanca { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}

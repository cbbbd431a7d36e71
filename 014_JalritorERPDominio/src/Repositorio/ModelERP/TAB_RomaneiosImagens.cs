/*
 * Holds the keys of a ticket image. Both the ticket and the user keys are nullable, because a
 * pending image is held under its user until its ticket exists.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RomaneiosImagens
	{
		public int Cod { get; set; }
		public int? CodRomaneio { get; set; }
		public int? CodUsuarios { get; set; }

		public virtual TAB_GraosBalancaCameras TAB_GraosBalancaCameras { get; set; }
		public virtual TAB_Romaneios TAB_Romaneios { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}

/*
 * Entity row that pairs one dashboard with one user through two required keys, each backed by its
 * navigation property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewDashboardsUsuarios
	{
		public int Cod { get; set; }
		public int CodIndicadoresNewDashboards { get; set; }
		public int CodUsuarios { get; set; }

		public virtual TAB_IndicadoresNewDashboards TAB_IndicadoresNewDashboards { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}

/*
 * Entity row of a filter configuration that belongs to one dashboard through the required key
 * CodIndicadoresNewDashboards.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_IndicadoresNewDashboardsFiltrosConfiguracoes
	{
		public int Cod { get; set; }
		public int CodIndicadoresNewDashboards { get; set; }

		public virtual TAB_IndicadoresNewDashboards TAB_IndicadoresNewDashboards { get; set; }
	}
}

/*
 * Criterion row belonging to one alert through CodAlertas and its navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AlertasCriterios
	{
		public int Cod { get; set; }
		public int CodAlertas { get; set; }

		public virtual TAB_Alertas TAB_Alertas { get; set; }
	}
}

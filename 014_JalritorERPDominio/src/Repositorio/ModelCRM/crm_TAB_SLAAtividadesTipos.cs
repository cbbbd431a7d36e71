/*
 * Per-SLA row with an optional decimal Horas value, belonging to one SLA through CodSLA.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_SLAAtividadesTipos
	{
		public int Cod { get; set; }
		public decimal? Horas { get; set; }
		public int CodSLA { get; set; }

		public virtual crm_TAB_SLA TAB_SLA { get; set; }
	}
}

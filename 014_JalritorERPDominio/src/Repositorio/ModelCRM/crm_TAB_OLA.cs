/*
 * OLA entity belonging to one SLA through CodSLA, with a set of per-status rows that the
 * constructor starts empty for new instances.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_OLA
	{
		public crm_TAB_OLA()
		{
			this.crm_TAB_OLAAtividadesStatus = new HashSet<crm_TAB_OLAAtividadesStatus>();
		}

		public int Cod { get; set; }
		public int CodSLA { get; set; }

		public virtual crm_TAB_SLA TAB_SLA { get; set; }
		public virtual ICollection<crm_TAB_OLAAtividadesStatus> crm_TAB_OLAAtividadesStatus { get; set; }
	}
}

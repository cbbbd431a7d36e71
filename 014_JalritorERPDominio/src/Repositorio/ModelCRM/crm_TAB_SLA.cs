/*
 * SLA entity that may be scoped to an activity group and to a product, both optional because their
 * codes are nullable. It owns its OLAs, per-activity-type rows and tags, and lists linked
 * activities; the constructor starts all four sets empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_SLA
	{
		public crm_TAB_SLA()
		{
			this.TAB_OLA = new HashSet<crm_TAB_OLA>();
			this.TAB_SLAAtividadesTipos = new HashSet<crm_TAB_SLAAtividadesTipos>();
			this.TAB_SLATags = new HashSet<crm_TAB_SLATags>();
			this.crm_TAB_Atividades = new HashSet<crm_TAB_Atividades>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Null leaves the SLA without that group link, and the same holds for the product code
		/// below.
		/// </summary>
		public int? CodAtividadesGrupos { get; set; }
		public int? CodProdutos { get; set; }

		public virtual crm_TAB_AtividadesGrupos TAB_AtividadesGrupos { get; set; }
		public virtual crm_TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<crm_TAB_OLA> TAB_OLA { get; set; }
		public virtual ICollection<crm_TAB_SLAAtividadesTipos> TAB_SLAAtividadesTipos { get; set; }
		public virtual ICollection<crm_TAB_SLATags> TAB_SLATags { get; set; }
		public virtual ICollection<crm_TAB_Atividades> crm_TAB_Atividades { get; set; }
	}
}

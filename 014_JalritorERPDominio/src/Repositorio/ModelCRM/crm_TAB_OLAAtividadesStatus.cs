/*
 * Row tying an OLA to an activity status and an activity type; each of the three codes sits beside
 * its matching navigation, and none of them is nullable.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_OLAAtividadesStatus
	{
		public int Cod { get; set; }
		public int CodOLA { get; set; }
		public int CodAtividadesStatus { get; set; }
		public int CodAtividadesTipos { get; set; }

		public virtual crm_TAB_AtividadesStatus crm_TAB_AtividadesStatus { get; set; }
		public virtual crm_TAB_AtividadesTipos crm_TAB_AtividadesTipos { get; set; }
		public virtual crm_TAB_OLA crm_TAB_OLA { get; set; }
	}
}

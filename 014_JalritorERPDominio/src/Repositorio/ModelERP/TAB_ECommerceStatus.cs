/*
 * Entity tying a store configuration (required CodECommerce) to an optional pre-sale status and an
 * optional order status. Either of those navigations may be null.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ECommerceStatus
	{
		public int Cod { get; set; }
		public int? CodPreVendaStatus { get; set; }
		public int CodECommerce { get; set; }
		public int? CodPedidosStatus { get; set; }

		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
		public virtual TAB_PedidosStatus TAB_PedidosStatus { get; set; }
		public virtual TAB_PreVendaConfiguradorStatus TAB_PreVendaConfiguradorStatus { get; set; }
	}
}

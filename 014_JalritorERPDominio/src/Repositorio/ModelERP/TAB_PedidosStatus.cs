/*
 * Entity for an order status, holding its links to e-commerce statuses and to per-user status
 * rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PedidosStatus
	{
		/// <summary>
		/// Empty sets keep both collections non-null on a new instance, so rows can be added before
		/// it is saved.
		/// </summary>
		public TAB_PedidosStatus()
		{
			this.TAB_ECommerceStatus = new HashSet<TAB_ECommerceStatus>();
			this.TAB_UsuariosPedidosStatus = new HashSet<TAB_UsuariosPedidosStatus>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ECommerceStatus> TAB_ECommerceStatus { get; set; }
		public virtual ICollection<TAB_UsuariosPedidosStatus> TAB_UsuariosPedidosStatus { get; set; }
	}
}

/*
 * Entity for an order logistics status, with the per-user rows that refer to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PedidosStatusLogistica
	{
		/// <summary>
		/// The empty set keeps the collection non-null on a fresh instance, ready for adds.
		/// </summary>
		public TAB_PedidosStatusLogistica()
		{
			this.TAB_UsuariosPedidosStatusLogistica = new HashSet<TAB_UsuariosPedidosStatusLogistica>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_UsuariosPedidosStatusLogistica> TAB_UsuariosPedidosStatusLogistica { get; set; }
	}
}

/*
 * Maps a route and the clients assigned to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Rotas
	{
		public TAB_Rotas()
		{
			// Starts the client set empty, so a new route can take clients without a null check.
			this.TAB_Clientes = new HashSet<TAB_Clientes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Clientes> TAB_Clientes { get; set; }
	}
}

/*
 * Entity for one recorded user position: nullable decimal Latitude and Longitude, a required user,
 * and the Data timestamp added by its Api partial. Its TAB_ClientesVisitas collection starts
 * empty, so new rows accept additions straight away.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_UsuariosRastreamento
	{
		public TAB_UsuariosRastreamento()
		{
			this.TAB_ClientesVisitas = new HashSet<TAB_ClientesVisitas>();
		}

		public int Cod { get; set; }
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }
		public int CodUsuarios { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_ClientesVisitas> TAB_ClientesVisitas { get; set; }
	}
}

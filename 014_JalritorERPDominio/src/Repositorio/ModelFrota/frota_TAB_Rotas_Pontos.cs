/*
 * Entity of one stop on a route: its key, optional coordinates, the required CodRotas of its route
 * and the customers linked to the stop; the city, sequence and validation members sit in this
 * class's other part.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
	public partial class frota_TAB_Rotas_Pontos
	{
		public frota_TAB_Rotas_Pontos()
		{
			this.frota_TAB_Rotas_PontosClientes = new HashSet<frota_TAB_Rotas_PontosClientes>();
		}

		public int Cod { get; set; }
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }
		public int CodRotas { get; set; }

		public virtual frota_TAB_Rotas frota_TAB_Rotas { get; set; }
		public virtual ICollection<frota_TAB_Rotas_PontosClientes> frota_TAB_Rotas_PontosClientes { get; set; }
	}
}

/*
 * Entity of a route: its key, the optional origin and destination coordinates, and the
 * expeditions, stops and trips that point at it, each reached through a navigation collection.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
	public partial class frota_TAB_Rotas
	{
		/// <summary>
		/// Each collection starts as an empty HashSet, so a new route can take stops, trips and
		/// expeditions before anything is loaded or saved.
		/// </summary>
		public frota_TAB_Rotas()
		{
			this.TAB_Expedicao = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Expedicao>();
			this.frota_TAB_Rotas_Pontos = new HashSet<frota_TAB_Rotas_Pontos>();
			this.frota_TAB_Viagens = new HashSet<frota_TAB_Viagens>();
		}

		public int Cod { get; set; }
		public decimal? LatitudeOrigem { get; set; }
		public decimal? LongitudeOrigem { get; set; }
		public decimal? LatitudeDestino { get; set; }
		public decimal? LongitudeDestino { get; set; }

		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Expedicao> TAB_Expedicao { get; set; }
		public virtual ICollection<frota_TAB_Rotas_Pontos> frota_TAB_Rotas_Pontos { get; set; }
		public virtual ICollection<frota_TAB_Viagens> frota_TAB_Viagens { get; set; }
	}
}

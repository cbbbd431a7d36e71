// Entity class written from its map (rastreabilidade_TAB_LaudosVisitasImagensMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
	public partial class rastreabilidade_TAB_LaudosVisitasImagens
	{
		public int Cod { get; set; }
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }
		public int CodLaudosVisitas { get; set; }

		public virtual rastreabilidade_TAB_LaudosVisitas rastreabilidade_TAB_LaudosVisitas { get; set; }
	}
}

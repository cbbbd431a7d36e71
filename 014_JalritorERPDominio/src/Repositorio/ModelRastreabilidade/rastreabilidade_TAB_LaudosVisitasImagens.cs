/*
 * Entity of an image of a visit report: optional Latitude and Longitude, and the required
 * CodLaudosVisitas of its report.
 */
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

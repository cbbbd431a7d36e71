/*
 * Entity of one point of a technical visit's path: optional Latitude and Longitude and the
 * required CodVisitasTecnicas of its visit.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
	public partial class rastreabilidade_TAB_VisitasTecnicasTrajetos
	{
		public int Cod { get; set; }
		public decimal? Latitude { get; set; }
		public decimal? Longitude { get; set; }
		public int CodVisitasTecnicas { get; set; }

		public virtual rastreabilidade_TAB_VisitasTecnicas rastreabilidade_TAB_VisitasTecnicas { get; set; }
	}
}

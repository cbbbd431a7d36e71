/*
 * Entity of a technical visit under a visit report (required CodLaudosVisitas), with its path
 * points in rastreabilidade_TAB_VisitasTecnicasTrajetos, a collection the constructor starts empty
 * so points can be added to a new visit.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
	public partial class rastreabilidade_TAB_VisitasTecnicas
	{
		public rastreabilidade_TAB_VisitasTecnicas()
		{
			this.rastreabilidade_TAB_VisitasTecnicasTrajetos = new HashSet<rastreabilidade_TAB_VisitasTecnicasTrajetos>();
		}

		public int Cod { get; set; }
		public int CodLaudosVisitas { get; set; }

		public virtual rastreabilidade_TAB_LaudosVisitas rastreabilidade_TAB_LaudosVisitas { get; set; }
		public virtual ICollection<rastreabilidade_TAB_VisitasTecnicasTrajetos> rastreabilidade_TAB_VisitasTecnicasTrajetos { get; set; }
	}
}

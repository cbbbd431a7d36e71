/*
 * Entity of a visit report on one field registration (required CodInscricoesCampos): optional area
 * and estimated production, and the images, inspections and technical visits that belong to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
	public partial class rastreabilidade_TAB_LaudosVisitas
	{
		/// <summary>
		/// All three child collections start as empty HashSets, so none of them is null on a new
		/// report.
		/// </summary>
		public rastreabilidade_TAB_LaudosVisitas()
		{
			this.rastreabilidade_TAB_LaudosVisitasImagens = new HashSet<rastreabilidade_TAB_LaudosVisitasImagens>();
			this.rastreabilidade_TAB_LaudosVistorias = new HashSet<rastreabilidade_TAB_LaudosVistorias>();
			this.rastreabilidade_TAB_VisitasTecnicas = new HashSet<rastreabilidade_TAB_VisitasTecnicas>();
		}

		public int Cod { get; set; }
		public decimal? Area { get; set; }
		public decimal? ProducaoEstimada { get; set; }
		public int CodInscricoesCampos { get; set; }

		public virtual rastreabilidade_TAB_InscricoesCampos rastreabilidade_TAB_InscricoesCampos { get; set; }
		public virtual ICollection<rastreabilidade_TAB_LaudosVisitasImagens> rastreabilidade_TAB_LaudosVisitasImagens { get; set; }
		public virtual ICollection<rastreabilidade_TAB_LaudosVistorias> rastreabilidade_TAB_LaudosVistorias { get; set; }
		public virtual ICollection<rastreabilidade_TAB_VisitasTecnicas> rastreabilidade_TAB_VisitasTecnicas { get; set; }
	}
}

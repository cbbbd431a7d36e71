/*
 * Entity of a contamination factor: only its key and the inspections that cite it, a collection
 * the constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
	public partial class rastreabilidade_TAB_LaudosVistoriasFatoresContaminacao
	{
		public rastreabilidade_TAB_LaudosVistoriasFatoresContaminacao()
		{
			this.rastreabilidade_TAB_LaudosVistorias = new HashSet<rastreabilidade_TAB_LaudosVistorias>();
		}

		public int Cod { get; set; }

		public virtual ICollection<rastreabilidade_TAB_LaudosVistorias> rastreabilidade_TAB_LaudosVistorias { get; set; }
	}
}

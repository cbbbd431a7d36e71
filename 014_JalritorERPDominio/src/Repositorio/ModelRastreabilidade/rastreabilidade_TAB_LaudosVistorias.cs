/*
 * Entity of an inspection within a visit report: optional hectare figures AprovadoHA, CondenadoHA
 * and RevistoriaHA, and required keys to the responsible technician's customer row (TAB_Clientes),
 * a contamination factor and the report.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelRastreabilidade
{
	public partial class rastreabilidade_TAB_LaudosVistorias
	{
		public int Cod { get; set; }
		public decimal? AprovadoHA { get; set; }
		public decimal? CondenadoHA { get; set; }
		public decimal? RevistoriaHA { get; set; }
		public int CodClientesResponsavelTecnico { get; set; }
		public int CodLaudosVistoriasFatoresContaminacao { get; set; }
		public int CodLaudosVisitas { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Clientes TAB_Clientes { get; set; }
		public virtual rastreabilidade_TAB_LaudosVisitas rastreabilidade_TAB_LaudosVisitas { get; set; }
		public virtual rastreabilidade_TAB_LaudosVistoriasFatoresContaminacao rastreabilidade_TAB_LaudosVistoriasFatoresContaminacao { get; set; }
	}
}

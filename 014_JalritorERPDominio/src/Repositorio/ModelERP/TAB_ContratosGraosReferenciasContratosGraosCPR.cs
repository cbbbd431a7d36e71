/*
 * Join entity between one sale grain contract and one CPR grain contract. Both keys are nullable
 * here, and ValidarCampos rejects null or non-positive values before a save.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosGraosReferenciasContratosGraosCPR
	{
		public int? CodContratosGraosCPR { get; set; }
		public int? CodContratosGraos { get; set; }
		public int Cod { get; set; }

		public virtual TAB_ContratosGraos TAB_ContratosGraos { get; set; }
		public virtual TAB_ContratosGraosCPR TAB_ContratosGraosCPR { get; set; }
	}
}

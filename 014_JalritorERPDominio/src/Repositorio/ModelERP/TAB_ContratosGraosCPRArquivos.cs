/*
 * Entity row tying a file to a CPR grain contract by the required key CodContratosGraosCPR and its
 * navigation property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosGraosCPRArquivos
	{
		public int Cod { get; set; }
		public int CodContratosGraosCPR { get; set; }

		public virtual TAB_ContratosGraosCPR TAB_ContratosGraosCPR { get; set; }
	}
}

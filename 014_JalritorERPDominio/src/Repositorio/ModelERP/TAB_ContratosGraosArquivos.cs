/*
 * Entity row linking a stored file to a grain contract by the required key CodContratosGraos and
 * its navigation property.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ContratosGraosArquivos
	{
		public int Cod { get; set; }
		public int CodContratosGraos { get; set; }

		public virtual TAB_ContratosGraos TAB_ContratosGraos { get; set; }
	}
}

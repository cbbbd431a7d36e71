/*
 * Entity giving a value to a cost center, with a required CodCentrosCusto and an optional
 * CodNotas, each with a navigation. A sibling part adds an optional sub-center key.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NotasCentrosCusto
	{
		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		public int CodCentrosCusto { get; set; }
		public int? CodNotas { get; set; }

		public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
		public virtual TAB_Notas TAB_Notas { get; set; }
	}
}

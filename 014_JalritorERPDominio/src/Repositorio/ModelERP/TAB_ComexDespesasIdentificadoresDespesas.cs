/*
 * Join row between an import expense and an expense identifier; both keys are non-nullable, so
 * each row names exactly one of each.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexDespesasIdentificadoresDespesas
	{
		public int Cod { get; set; }
		public int CodComexDespesas { get; set; }
		public int CodComexDespesasIdentificadores { get; set; }

		public virtual TAB_ComexDespesas TAB_ComexDespesas { get; set; }
		public virtual TAB_ComexDespesasIdentificadores TAB_ComexDespesasIdentificadores { get; set; }
	}
}

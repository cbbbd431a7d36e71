/*
 * Expense identifier entity: a key and its expense links; the Agro part refuses deletion while any
 * TAB_ComexDespesasIdentificadoresDespesas row still carries this Cod.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexDespesasIdentificadores
	{
		public TAB_ComexDespesasIdentificadores()
		{
			this.TAB_ComexDespesasIdentificadoresDespesas = new HashSet<TAB_ComexDespesasIdentificadoresDespesas>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ComexDespesasIdentificadoresDespesas> TAB_ComexDespesasIdentificadoresDespesas { get; set; }
	}
}

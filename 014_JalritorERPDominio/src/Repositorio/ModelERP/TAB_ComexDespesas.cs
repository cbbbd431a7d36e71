/*
 * Import expense entity: a key, four optional links (chart of accounts, cost centre, sub cost
 * centre and financial document type), and the identifier links and process expenses that point to
 * it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexDespesas
	{
		/// <summary>
		/// Both collections start as empty sets, so code can add to a new expense without a null
		/// check.
		/// </summary>
		public TAB_ComexDespesas()
		{
			this.TAB_ComexDespesasIdentificadoresDespesas = new HashSet<TAB_ComexDespesasIdentificadoresDespesas>();
			this.TAB_ComexProcessosFinanceiroDespesas = new HashSet<TAB_ComexProcessosFinanceiroDespesas>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Each of these keys is an int?, so an expense may be saved with none of the four links
		/// set.
		/// </summary>
		public int? CodPlanoContas { get; set; }
		public int? CodSubCentrosCusto { get; set; }
		public int? CodFinanceiroTipoDocumento { get; set; }
		public int? CodCentrosCusto { get; set; }

		public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
		public virtual TAB_ContabilidadePlanoContas TAB_ContabilidadePlanoContas { get; set; }
		public virtual TAB_FinanceiroTipoDocumentos TAB_FinanceiroTipoDocumentos { get; set; }
		public virtual TAB_SubCentrosCusto TAB_SubCentrosCusto { get; set; }
		public virtual ICollection<TAB_ComexDespesasIdentificadoresDespesas> TAB_ComexDespesasIdentificadoresDespesas { get; set; }
		public virtual ICollection<TAB_ComexProcessosFinanceiroDespesas> TAB_ComexProcessosFinanceiroDespesas { get; set; }
	}
}

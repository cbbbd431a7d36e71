/*
 * Generated half of an import process expense: an optional amount and the required user, process
 * and expense keys, with the apportionment rows and financial titles that point to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosFinanceiroDespesas
	{
		public TAB_ComexProcessosFinanceiroDespesas()
		{
			this.TAB_ComexProcessosDespesasProdutosRateio = new HashSet<TAB_ComexProcessosDespesasProdutosRateio>();
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
		}

		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		/// <summary>
		/// These three keys are non-nullable ints, so a new row holds 0 in each until set; the Agro
		/// part's validation reports each one that is still 0 or less.
		/// </summary>
		public int CodUsuarios { get; set; }
		public int CodComexProcessos { get; set; }
		public int CodComexDespesas { get; set; }

		public virtual TAB_ComexDespesas TAB_ComexDespesas { get; set; }
		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_ComexProcessosDespesasProdutosRateio> TAB_ComexProcessosDespesasProdutosRateio { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
	}
}

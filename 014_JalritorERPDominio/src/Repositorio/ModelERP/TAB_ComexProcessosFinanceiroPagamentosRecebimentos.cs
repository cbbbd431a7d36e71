/*
 * Payment or receipt of an import process: optional Valor, Taxa and ValorRS, the required process
 * key, and the financial titles linked to it, started as an empty set.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosFinanceiroPagamentosRecebimentos
	{
		public TAB_ComexProcessosFinanceiroPagamentosRecebimentos()
		{
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
		}

		public int Cod { get; set; }
		public decimal? Valor { get; set; }
		public decimal? Taxa { get; set; }
		public decimal? ValorRS { get; set; }
		public int CodComexProcessos { get; set; }

		public virtual TAB_ComexProcessos TAB_ComexProcessos { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
	}
}

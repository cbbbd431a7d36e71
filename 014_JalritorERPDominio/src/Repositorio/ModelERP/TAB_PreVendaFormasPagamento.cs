/*
 * Entity for a payment on a pre-sale with its amount; advance-payment rows in
 * TAB_FinanceiroAdiantamentosFormasPagamento hang from it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaFormasPagamento
	{
		/// <summary>
		/// Starts that collection empty and non-null.
		/// </summary>
		public TAB_PreVendaFormasPagamento()
		{
			this.TAB_FinanceiroAdiantamentosFormasPagamento = new HashSet<TAB_FinanceiroAdiantamentosFormasPagamento>();
		}

		public int Cod { get; set; }
		public decimal? Valor { get; set; }

		public virtual ICollection<TAB_FinanceiroAdiantamentosFormasPagamento> TAB_FinanceiroAdiantamentosFormasPagamento { get; set; }
	}
}

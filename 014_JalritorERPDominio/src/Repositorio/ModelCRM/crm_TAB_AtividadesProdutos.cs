/*
 * A product line on an activity: quantity, value, discount and total as nullable decimals, a
 * required product and an optional activity.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesProdutos
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public decimal? Valor { get; set; }
		public decimal? Desconto { get; set; }
		/// <summary>
		/// Total is a plain stored value that nothing in this class computes, so a change to
		/// quantity, value or discount also needs Total set.
		/// </summary>
		public decimal? Total { get; set; }
		public int CodProdutos { get; set; }
		public int? CodAtividades { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Produtos TAB_Produtos { get; set; }
		public virtual crm_TAB_Atividades crm_TAB_Atividades { get; set; }
	}
}

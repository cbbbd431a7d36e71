/*
 * Quantity of one import-process product loaded into one container; both keys are required, so
 * each row links exactly one of each.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ComexProcessosProdutosContainer
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int CodComexProcessosContainer { get; set; }
		public int CodComexProcessosProdutos { get; set; }

		public virtual TAB_ComexProcessosContainer TAB_ComexProcessosContainer { get; set; }
		public virtual TAB_ComexProcessosProdutos TAB_ComexProcessosProdutos { get; set; }
	}
}

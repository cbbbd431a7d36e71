/*
 * Entity linking a note, an exit item and a purchase item with a quantity. Both item navigations
 * are TAB_NotasItens, so they must be mapped apart, and their names do not say which key each one
 * follows.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_NotasItensRessarcimentoICMSST
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int CodNotasItensSaida { get; set; }
		public int CodNotasItensCompra { get; set; }
		public int CodNotas { get; set; }

		public virtual TAB_Notas TAB_Notas { get; set; }
		public virtual TAB_NotasItens TAB_NotasItens { get; set; }
		public virtual TAB_NotasItens TAB_NotasItens1 { get; set; }
	}
}

/*
 * Row holding a lot quantity under a pre-sale item; the item key is nullable, so a row may exist
 * unlinked.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaItensLote
	{
		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int? CodPreVendaItens { get; set; }

		public virtual TAB_PreVendaItens TAB_PreVendaItens { get; set; }
	}
}

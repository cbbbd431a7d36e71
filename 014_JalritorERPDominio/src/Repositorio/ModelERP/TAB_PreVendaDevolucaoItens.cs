/*
 * Row for one returned product: it keys to the return, the original pre-sale and the product, all
 * non-nullable, so each row names all three.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_PreVendaDevolucaoItens
	{
		public int Cod { get; set; }
		public int CodPreVendaDevolucao { get; set; }
		public int CodPreVenda { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_PreVenda TAB_PreVenda { get; set; }
		public virtual TAB_PreVendaDevolucao TAB_PreVendaDevolucao { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
	}
}

/*
 * A customer-specific price: one Preco for a product under a price type. All three keys are
 * non-nullable, while Preco may be null, meaning no value is stored.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ClientesProdutosPrecos
	{
		public int Cod { get; set; }
		public decimal? Preco { get; set; }
		public int CodClientes { get; set; }
		public int CodProdutosPrecosTipos { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
	}
}

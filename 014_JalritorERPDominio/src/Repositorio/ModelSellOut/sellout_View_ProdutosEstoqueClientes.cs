/*
 * Row of the sell-out view: purchases, returns, informed stock and sales quantities for a product
 * and customer on DataEmissao, with an optional seller; the Estoque2 part adds descriptive
 * columns.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelSellOut
{
	public partial class sellout_View_ProdutosEstoqueClientes
	{
		public decimal? Compras { get; set; }
		public decimal? Devolucoes { get; set; }
		public decimal? EstoqueInformado { get; set; }
		public decimal? QuantidadeVendas { get; set; }
		public DateTime DataEmissao { get; set; }
		public int CodProdutos { get; set; }
		public int CodClientes { get; set; }
		public int? CodVendedor { get; set; }
	}
}

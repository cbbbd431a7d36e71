/*
 * One line of a product kit: it joins the parent product (CodProdutosPai) to another product
 * (CodProdutos) with a Quantidade, and carries the kit's prices.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosKit
	{
		public TAB_ProdutosKit()
		{
			this.TAB_ProdutosKitPrecos = new HashSet<TAB_ProdutosKitPrecos>();
		}

		public int Cod { get; set; }
		public decimal? Quantidade { get; set; }
		public int CodProdutos { get; set; }
		public int CodProdutosPai { get; set; }

		/// <summary>
		/// The two navigations to TAB_Produtos need distinct names: TAB_Produtos follows
		/// CodProdutos, and TAB_Produtos_Pai follows CodProdutosPai.
		/// </summary>
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Produtos TAB_Produtos_Pai { get; set; }
		public virtual ICollection<TAB_ProdutosKitPrecos> TAB_ProdutosKitPrecos { get; set; }
	}
}

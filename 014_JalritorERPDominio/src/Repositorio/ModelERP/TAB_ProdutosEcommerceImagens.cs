/*
 * Connects a product image to a product's store link and to the product itself; the store's own
 * image code is kept in another part of the class.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosEcommerceImagens
	{
		public int Cod { get; set; }
		public int? CodProdutosImagens { get; set; }
		/// <summary>
		/// All three keys are nullable, so a row may lack the image, the store link or the product,
		/// and code that follows these navigations must check for null.
		/// </summary>
		public int? CodProdutosEcommerce { get; set; }
		public int? CodProdutos { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_ProdutosECommerce TAB_ProdutosECommerce { get; set; }
		public virtual TAB_ProdutosImagens TAB_ProdutosImagens { get; set; }
	}
}

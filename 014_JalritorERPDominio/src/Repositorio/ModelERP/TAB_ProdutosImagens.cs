/*
 * An image of a product, linked to stores through two separate entities,
 * TAB_ProdutosEcommerceImagens and TAB_ProdutosImagensECommerce, each started as an empty
 * collection.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosImagens
	{
		public TAB_ProdutosImagens()
		{
			this.TAB_ProdutosEcommerceImagens = new HashSet<TAB_ProdutosEcommerceImagens>();
			this.TAB_ProdutosImagensECommerce = new HashSet<TAB_ProdutosImagensECommerce>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Nullable, so an image row may not belong to any product.
		/// </summary>
		public int? CodProdutos { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<TAB_ProdutosEcommerceImagens> TAB_ProdutosEcommerceImagens { get; set; }
		public virtual ICollection<TAB_ProdutosImagensECommerce> TAB_ProdutosImagensECommerce { get; set; }
	}
}

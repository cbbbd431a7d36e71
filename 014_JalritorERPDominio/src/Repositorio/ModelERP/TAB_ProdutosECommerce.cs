/*
 * Entity Framework row linking one TAB_Produtos to one TAB_ECommerce, with optional category and
 * highlight references, an ErroIntegracao text and three child collections that the constructor
 * starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosECommerce
	{
		/// <summary>
		/// This TAB_ProdutosEcommerceImagens set is separate from the one on TAB_Produtos; adding
		/// an image to one does not add it to the other.
		/// </summary>
		public TAB_ProdutosECommerce()
		{
			this.TAB_ProdutosECommerceCatalogos = new HashSet<TAB_ProdutosECommerceCatalogos>();
			this.TAB_ProdutosECommerceVariantes = new HashSet<TAB_ProdutosECommerceVariantes>();
			this.TAB_ProdutosEcommerceImagens = new HashSet<TAB_ProdutosEcommerceImagens>();
		}

		public int Cod { get; set; }
		public string ErroIntegracao { get; set; }
		/// <summary>
		/// Non-nullable, as is CodProdutos, so a new instance holds 0 in both until they are set.
		/// </summary>
		public int CodECommerce { get; set; }
		public int? CodEcommerceCategorias { get; set; }
		public int? CodECommerceDestaquesPortal { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
		public virtual TAB_EcommerceCategorias TAB_EcommerceCategorias { get; set; }
		public virtual TAB_EcommerceDestaques TAB_EcommerceDestaques { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual ICollection<TAB_ProdutosECommerceCatalogos> TAB_ProdutosECommerceCatalogos { get; set; }
		public virtual ICollection<TAB_ProdutosECommerceVariantes> TAB_ProdutosECommerceVariantes { get; set; }
		public virtual ICollection<TAB_ProdutosEcommerceImagens> TAB_ProdutosEcommerceImagens { get; set; }
	}
}

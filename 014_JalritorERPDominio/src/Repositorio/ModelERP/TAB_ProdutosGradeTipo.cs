/*
 * A single cell of a product grid. Barcodes, missing purchase items, store grid links, store
 * variants, ad variants and external codes all point at it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosGradeTipo
	{
		/// <summary>
		/// Each collection starts as an empty HashSet so related rows can be added to a cell that
		/// is new or not yet saved; without this, calling Add on a fresh instance would throw a
		/// NullReferenceException.
		/// </summary>
		public TAB_ProdutosGradeTipo()
		{
			this.TAB_ComprasItensFaltantes = new HashSet<TAB_ComprasItensFaltantes>();
			this.TAB_ProdutosCodigoBarra = new HashSet<TAB_ProdutosCodigoBarra>();
			this.TAB_ProdutosECommerceGradeTipo = new HashSet<TAB_ProdutosECommerceGradeTipo>();
			this.TAB_ProdutosECommerceVariantes = new HashSet<TAB_ProdutosECommerceVariantes>();
			this.TAB_ProdutosEcommerceAnunciosVariantes = new HashSet<TAB_ProdutosEcommerceAnunciosVariantes>();
			this.TAB_ProdutosGradeTipoCodigosExterno = new HashSet<TAB_ProdutosGradeTipoCodigosExterno>();
		}

		public int Cod { get; set; }
		/// <summary>
		/// Nullable, so a cell may be stored without a grid; in that case the TAB_ProdutosGrade
		/// navigation is null.
		/// </summary>
		public int? CodProdutosGrade { get; set; }

		public virtual TAB_ProdutosGrade TAB_ProdutosGrade { get; set; }
		public virtual ICollection<TAB_ComprasItensFaltantes> TAB_ComprasItensFaltantes { get; set; }
		public virtual ICollection<TAB_ProdutosCodigoBarra> TAB_ProdutosCodigoBarra { get; set; }
		public virtual ICollection<TAB_ProdutosECommerceGradeTipo> TAB_ProdutosECommerceGradeTipo { get; set; }
		public virtual ICollection<TAB_ProdutosECommerceVariantes> TAB_ProdutosECommerceVariantes { get; set; }
		public virtual ICollection<TAB_ProdutosEcommerceAnunciosVariantes> TAB_ProdutosEcommerceAnunciosVariantes { get; set; }
		public virtual ICollection<TAB_ProdutosGradeTipoCodigosExterno> TAB_ProdutosGradeTipoCodigosExterno { get; set; }
	}
}

/*
 * Ties a product's store link (TAB_ProdutosECommerce) to a grid cell, which is the variant the
 * store sees; the store link is required.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosECommerceVariantes
	{
		public int Cod { get; set; }
		/// <summary>
		/// Nullable, so a variant row may exist without a grid cell, and TAB_ProdutosGradeTipo is
		/// then null.
		/// </summary>
		public int? CodProdutosGradeTipo { get; set; }
		public int CodProdutosECommerce { get; set; }

		public virtual TAB_ProdutosECommerce TAB_ProdutosECommerce { get; set; }
		public virtual TAB_ProdutosGradeTipo TAB_ProdutosGradeTipo { get; set; }
	}
}

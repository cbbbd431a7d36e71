/*
 * Entity Framework entity for an e-commerce category row: its codes, references to its
 * TAB_ECommerce and TAB_ProdutosGrupos, and a collection of TAB_ProdutosECommerce that starts
 * empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_EcommerceCategorias
	{
		public TAB_EcommerceCategorias()
		{
			this.TAB_ProdutosECommerce = new HashSet<TAB_ProdutosECommerce>();
		}

		public int Cod { get; set; }
		public int CodECommerce { get; set; }
		/// <summary>
		/// Nullable, unlike CodECommerce: a category may hold no group code, and null is not the
		/// same as 0.
		/// </summary>
		public int? CodProdutosGrupos { get; set; }

		public virtual TAB_ECommerce TAB_ECommerce { get; set; }
		public virtual TAB_ProdutosGrupos TAB_ProdutosGrupos { get; set; }
		public virtual ICollection<TAB_ProdutosECommerce> TAB_ProdutosECommerce { get; set; }
	}
}

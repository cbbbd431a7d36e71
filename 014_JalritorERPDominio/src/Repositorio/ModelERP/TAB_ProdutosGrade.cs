/*
 * A product grid, together with the cells (TAB_ProdutosGradeTipo) it holds and its links to
 * stores.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ProdutosGrade
	{
		/// <summary>
		/// Starts both collections empty, so cells and store links can be added to a new grid
		/// before it is saved without a null check.
		/// </summary>
		public TAB_ProdutosGrade()
		{
			this.TAB_ProdutosECommerceGrades = new HashSet<TAB_ProdutosECommerceGrade>();
			this.TAB_ProdutosGradeTipo = new HashSet<TAB_ProdutosGradeTipo>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ProdutosECommerceGrade> TAB_ProdutosECommerceGrades { get; set; }
		public virtual ICollection<TAB_ProdutosGradeTipo> TAB_ProdutosGradeTipo { get; set; }
	}
}

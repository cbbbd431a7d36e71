/*
 * Category entity holding its Cod and a collection of subcategories, which the constructor starts
 * as an empty HashSet.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_Categorias
	{
		public crm_TAB_Categorias()
		{
			this.TAB_CategoriasSub = new HashSet<crm_TAB_CategoriasSub>();
		}

		public int Cod { get; set; }

		public virtual ICollection<crm_TAB_CategoriasSub> TAB_CategoriasSub { get; set; }
	}
}

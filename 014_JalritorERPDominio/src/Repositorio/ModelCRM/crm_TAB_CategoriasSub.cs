/*
 * Subcategory entity that points back to its parent category through CodCategorias and the
 * TAB_Categorias navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_CategoriasSub
	{
		public int Cod { get; set; }
		public int CodCategorias { get; set; }

		public virtual crm_TAB_Categorias TAB_Categorias { get; set; }
	}
}

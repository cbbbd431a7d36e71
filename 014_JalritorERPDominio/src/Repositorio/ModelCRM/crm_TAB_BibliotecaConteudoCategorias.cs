/*
 * A library category with the content items and subcategories that refer to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_BibliotecaConteudoCategorias
	{
		/// <summary>
		/// Both collections start empty, so a new category can take items and subcategories without
		/// a null check.
		/// </summary>
		public crm_TAB_BibliotecaConteudoCategorias()
		{
			this.crm_TAB_BibliotecaConteudo = new HashSet<crm_TAB_BibliotecaConteudo>();
			this.crm_TAB_BibliotecaConteudoSubCategorias = new HashSet<crm_TAB_BibliotecaConteudoSubCategorias>();
		}

		public int Cod { get; set; }

		public virtual ICollection<crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaConteudoSubCategorias> crm_TAB_BibliotecaConteudoSubCategorias { get; set; }
	}
}

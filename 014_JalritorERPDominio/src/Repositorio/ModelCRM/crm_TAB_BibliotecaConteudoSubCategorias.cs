/*
 * Content-library subcategory entity: it holds its Cod, the parent category's code beside that
 * category's navigation, and a set of content items that the constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_BibliotecaConteudoSubCategorias
	{
		public crm_TAB_BibliotecaConteudoSubCategorias()
		{
			// The set starts empty so items can be added to a new, unsaved subcategory without a
			// null check first.
			this.crm_TAB_BibliotecaConteudo = new HashSet<crm_TAB_BibliotecaConteudo>();
		}

		public int Cod { get; set; }
		public int CodBibliotecaConteudoCategorias { get; set; }

		public virtual crm_TAB_BibliotecaConteudoCategorias crm_TAB_BibliotecaConteudoCategorias { get; set; }
		public virtual ICollection<crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo { get; set; }
	}
}

/*
 * A library content status with the content items and CRM user status permissions that refer to
 * it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_BibliotecaConteudoStatus
	{
		/// <summary>
		/// Both collections start empty, so related rows can be added to a new status without null
		/// checks.
		/// </summary>
		public crm_TAB_BibliotecaConteudoStatus()
		{
			this.crm_TAB_BibliotecaConteudo = new HashSet<crm_TAB_BibliotecaConteudo>();
			this.erp_TAB_UsuariosBibliotecaConteudoStatusCRM = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosBibliotecaConteudoStatusCRM>();
		}

		public int Cod { get; set; }

		public virtual ICollection<crm_TAB_BibliotecaConteudo> crm_TAB_BibliotecaConteudo { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_UsuariosBibliotecaConteudoStatusCRM> erp_TAB_UsuariosBibliotecaConteudoStatusCRM { get; set; }
	}
}

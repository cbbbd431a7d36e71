/*
 * Project type entity with its Cod and the projects of that type, a set the constructor starts
 * empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosTipos
	{
		public crm_TAB_ProjetosTipos()
		{
			this.crm_TAB_Projetos = new HashSet<crm_TAB_Projetos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<crm_TAB_Projetos> crm_TAB_Projetos { get; set; }
	}
}

/*
 * Account view entity with its Cod and the CRM activities linked to it, a set the constructor
 * starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_V_Contas
	{
		public crm_V_Contas()
		{
			this.crm_TAB_Atividades = new HashSet<crm_TAB_Atividades>();
		}

		public int Cod { get; set; }

		public virtual ICollection<crm_TAB_Atividades> crm_TAB_Atividades { get; set; }
	}
}

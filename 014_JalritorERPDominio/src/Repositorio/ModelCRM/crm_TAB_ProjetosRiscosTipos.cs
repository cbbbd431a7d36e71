// Entity class written from its map (crm_TAB_ProjetosRiscosTiposMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosRiscosTipos
	{
		public crm_TAB_ProjetosRiscosTipos()
		{
			this.crm_TAB_ProjetosRiscos = new HashSet<crm_TAB_ProjetosRiscos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<crm_TAB_ProjetosRiscos> crm_TAB_ProjetosRiscos { get; set; }
	}
}

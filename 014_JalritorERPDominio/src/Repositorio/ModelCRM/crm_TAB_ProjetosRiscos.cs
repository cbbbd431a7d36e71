// Entity class written from its map (crm_TAB_ProjetosRiscosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosRiscos
	{
		public int Cod { get; set; }
		public int CodProjetos { get; set; }
		public int CodProjetosRiscosTipos { get; set; }

		public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
		public virtual crm_TAB_ProjetosRiscosTipos crm_TAB_ProjetosRiscosTipos { get; set; }
	}
}

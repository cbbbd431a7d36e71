// Entity class written from its map (crm_TAB_ProjetosRequisitosMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ProjetosRequisitos
	{
		public int Cod { get; set; }
		public int CodProjetos { get; set; }

		public virtual crm_TAB_Projetos crm_TAB_Projetos { get; set; }
	}
}

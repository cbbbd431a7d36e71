// Entity class written from its map (crm_TAB_AtividadesGruposTagsMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesGruposTags
	{
		public int Cod { get; set; }
	}
}

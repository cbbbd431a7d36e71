// Entity class written from its map (crm_TAB_AtividadesLogTempoMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesLogTempo
	{
		public int Cod { get; set; }
	}
}

// Entity class written from its map (crm_TAB_AtividadesCardsMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesCards
	{
		public int Cod { get; set; }
		public int? CodAtividadesTipos { get; set; }

		public virtual crm_TAB_AtividadesTipos TAB_AtividadesTipos { get; set; }
	}
}

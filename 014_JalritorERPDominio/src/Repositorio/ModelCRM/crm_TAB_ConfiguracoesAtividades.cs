// Entity class written from its map (crm_TAB_ConfiguracoesAtividadesMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ConfiguracoesAtividades
	{
		public int Cod { get; set; }
		public int CodAtividadesStatus { get; set; }

		public virtual crm_TAB_AtividadesStatus crm_TAB_AtividadesStatus { get; set; }
	}
}

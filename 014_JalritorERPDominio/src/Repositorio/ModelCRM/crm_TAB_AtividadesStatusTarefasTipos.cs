/*
 * Entity row tied to one status through the required CodAtividadesStatus and its navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesStatusTarefasTipos
	{
		public int Cod { get; set; }
		public int CodAtividadesStatus { get; set; }

		public virtual crm_TAB_AtividadesStatus crm_TAB_AtividadesStatus { get; set; }
	}
}

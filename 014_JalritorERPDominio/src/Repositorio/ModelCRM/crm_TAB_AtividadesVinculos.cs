/*
 * Connects two activities, one by CodAtividadesAntecessor and one by CodAtividadesSucessor, each
 * key with its own navigation to crm_TAB_Atividades.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesVinculos
	{
		public int CodAtividadesAntecessor { get; set; }
		public int CodAtividadesSucessor { get; set; }

		public virtual crm_TAB_Atividades crm_TAB_Atividades { get; set; }
		public virtual crm_TAB_Atividades crm_TAB_Atividades_Sucessor { get; set; }
	}
}

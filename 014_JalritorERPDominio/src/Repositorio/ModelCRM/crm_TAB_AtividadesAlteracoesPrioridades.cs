/*
 * Records a priority change on an activity: which activity, the new priority, the reason, when and
 * by which user, with navigations to the activity and priority.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesAlteracoesPrioridades
	{
		public int Cod { get; set; }
		public int CodAtividades { get; set; }
		public int CodAtividadesPrioridades { get; set; }
		public string Motivo { get; set; }
		public DateTime Data { get; set; }
		public int CodUsuarios { get; set; }

		/// <summary>
		/// Virtual, so EF can load the changed activity when the property is first read.
		/// </summary>
		public virtual crm_TAB_Atividades crm_TAB_Atividades { get; set; }
		public virtual crm_TAB_AtividadesPrioridades crm_TAB_AtividadesPrioridades { get; set; }
	}
}

/*
 * Entity Framework entity for a task. It is keyed to its type and to a CRM activity group,
 * optionally to a CRM activity and a sprint, and has an Azure DevOps link and its time entries.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Tarefas
	{
		public TAB_Tarefas()
		{
			// Time entries start as an empty set, so a new task can take entries before it is
			// saved.
			this.TAB_TarefasTempos = new HashSet<TAB_TarefasTempos>();
		}

		public int Cod { get; set; }
		public int CodTarefasTipos { get; set; }
		/// <summary>
		/// CodAtividades and CodConfiguracoesSprint may be null, while CodAtividadesGrupos is
		/// required and defaults to 0.
		/// </summary>
		public int? CodAtividades { get; set; }
		public int CodAtividadesGrupos { get; set; }
		public int? CodConfiguracoesSprint { get; set; }

		public virtual TAB_TarefasAzureDevops TAB_TarefasAzureDevops { get; set; }
		public virtual TAB_TarefasTipos TAB_TarefasTipos { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_Atividades crm_TAB_Atividades { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
		public virtual Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_ConfiguracoesSprint crm_TAB_ConfiguracoesSprint { get; set; }
		public virtual ICollection<TAB_TarefasTempos> TAB_TarefasTempos { get; set; }
	}
}

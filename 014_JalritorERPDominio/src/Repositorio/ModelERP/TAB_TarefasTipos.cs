/*
 * Entity Framework entity for a task type, holding its tasks and the CRM task settings that refer
 * to it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TarefasTipos
	{
		public TAB_TarefasTipos()
		{
			this.TAB_Tarefas = new HashSet<TAB_Tarefas>();
			// The CRM set's element type is in ModelCRM, so it is written with its full namespace.
			this.crm_TAB_ConfiguracoesTarefas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_ConfiguracoesTarefas>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_Tarefas> TAB_Tarefas { get; set; }
		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelCRM.crm_TAB_ConfiguracoesTarefas> crm_TAB_ConfiguracoesTarefas { get; set; }
	}
}

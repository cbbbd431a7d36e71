/*
 * Sprint configuration entity with a description and a DataInicio to DataFim date range, linked to
 * ERP tasks and CRM activities. Both dates are non-nullable DateTime, so every row carries both.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_ConfiguracoesSprint
	{
		public crm_TAB_ConfiguracoesSprint()
		{
			// Both sets start empty so a new sprint can take tasks and activities before it is
			// first saved.
			this.TAB_Tarefas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Tarefas>();
			this.crm_TAB_Atividades = new HashSet<crm_TAB_Atividades>();
		}

		public int Cod { get; set; }
		public string Descricao { get; set; }
		public DateTime DataInicio { get; set; }
		public DateTime DataFim { get; set; }

		public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Tarefas> TAB_Tarefas { get; set; }
		public virtual ICollection<crm_TAB_Atividades> crm_TAB_Atividades { get; set; }
	}
}

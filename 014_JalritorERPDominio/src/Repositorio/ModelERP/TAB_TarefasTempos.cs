/*
 * Entity Framework entity for one time entry of a task, linked through CodTarefas.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TarefasTempos
	{
		public int Cod { get; set; }
		public int CodTarefas { get; set; }

		public virtual TAB_Tarefas TAB_Tarefas { get; set; }
	}
}

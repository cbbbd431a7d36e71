// Members of TAB_TarefasTempos that the task rules (GravarTarefas, GravarTarefasTempos) read and
// write: one time entry of a task, from start date/time to end date/time (times as "HH:mm" text), and
// its length in minutes; the map leaves the columns to EF's conventions.
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_TarefasTempos
	{
		public DateTime? DataInicio { get; set; }
		public string HoraInicio { get; set; }
		public DateTime? DataFim { get; set; }
		public string HoraFim { get; set; }
		public int? Tempo { get; set; }
	}
}

// Members of TAB_Tarefas that the task rules (RegrasDeNegocio/Tarefas) read; the map leaves the
// column to EF's conventions. StatusTarefa is the status a task is confirmed, rescheduled or
// cancelled with (no value: none of these yet).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Tarefas
    {
        public enum StatusTarefa
        {
            Confirmada = 1,
            Reagendada = 2,
            Cancelada = 3
        }

        public StatusTarefa? CodStatusTarefa { get; set; }
    }
}

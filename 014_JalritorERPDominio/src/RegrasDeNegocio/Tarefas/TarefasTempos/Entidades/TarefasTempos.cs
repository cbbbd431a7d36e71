// One time entry of a task as the task rules hand it on.
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.TarefasTempos.Entidades
{
    /// <summary>
    /// A time entry: start and end (dates, with "HH:mm" times) and its length in minutes. A task
    /// that is not saved yet is given as TAB_Tarefas instead of CodTarefas.
    /// </summary>
    public class TarefasTempos
    {
        public int Cod { get; set; }
        public int CodTarefas { get; set; }
        public DateTime DataInicio { get; set; }
        public string HoraInicio { get; set; }
        public DateTime DataFim { get; set; }
        public string HoraFim { get; set; }
        public int Tempo { get; set; }
        public TAB_Tarefas TAB_Tarefas { get; set; }
    }
}

/*
 * Holds work-item figures for a TAB_Tarefas row: a required IdAzureDevops, optional PlanningPoker,
 * OriginalEstimate, Remaining and Completed integers, and a Tags string.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_TarefasAzureDevops
    {
        public int Cod { get; set; }
        public int IdAzureDevops { get; set; }
        public Nullable<int> PlanningPoker { get; set; }
        public Nullable<int> OriginalEstimate { get; set; }
        public Nullable<int> Remaining { get; set; }
        public Nullable<int> Completed { get; set; }
        public string Tags { get; set; }
    
        public virtual TAB_Tarefas TAB_Tarefas { get; set; }
    }
}

/*
 * Entity Framework mapping for TAB_TarefasAzureDevops that sets its table and Cod key and ties
 * each row one-to-one to a task.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_TarefasAzureDevopsMap : EntityTypeConfiguration<TAB_TarefasAzureDevops>
    {
        public TAB_TarefasAzureDevopsMap()
        {
            ToTable("TAB_TarefasAzureDevops");
            HasKey(s => s.Cod);
            // A one-to-zero-or-one link in which this entity is the dependent, so its Cod doubles
            // as the foreign key to TAB_Tarefas. A row cannot exist without its task.
            this.HasRequired(t => t.TAB_Tarefas).WithOptional(t => t.TAB_TarefasAzureDevops);
        }
    }
}

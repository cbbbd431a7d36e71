/*
 * Maps sprint settings to crm.TAB_ConfiguracoesSprint, keyed on Cod. Tasks and activities link to
 * it optionally through CodConfiguracoesSprint, so either can exist without a sprint.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ConfiguracoesSprint
internal class crm_TAB_ConfiguracoesSprintMap : EntityTypeConfiguration<crm_TAB_ConfiguracoesSprint>
{
    public crm_TAB_ConfiguracoesSprintMap()
    {
        this.ToTable("TAB_ConfiguracoesSprint", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.TAB_Tarefas)
            .WithOptional(e => e.crm_TAB_ConfiguracoesSprint)
            .HasForeignKey(e => e.CodConfiguracoesSprint)
            .WillCascadeOnDelete(false);

        // With cascade off, deleting a sprint never deletes its tasks or activities; rows still
        // pointing at it block the delete until their CodConfiguracoesSprint is cleared.
        this.HasMany(e => e.crm_TAB_Atividades)
            .WithOptional(e => e.crm_TAB_ConfiguracoesSprint)
            .HasForeignKey(e => e.CodConfiguracoesSprint)
            .WillCascadeOnDelete(false);
    }
}

}

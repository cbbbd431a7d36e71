/*
 * Maps project stages to crm.TAB_ProjetosEtapas, keyed on Cod. Activities may optionally reference
 * a stage through CodProjetosEtapas, while crm_TAB_ProjetosEtapasAlteracoesPrevisao rows must.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ProjetosEtapas
internal class crm_TAB_ProjetosEtapasMap : EntityTypeConfiguration<crm_TAB_ProjetosEtapas>
{
    public crm_TAB_ProjetosEtapasMap()
    {
        this.ToTable("TAB_ProjetosEtapas", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.crm_TAB_Atividades)
            .WithOptional(e => e.crm_TAB_ProjetosEtapas)
            .HasForeignKey(e => e.CodProjetosEtapas)
            .WillCascadeOnDelete(false);

        // Each crm_TAB_ProjetosEtapasAlteracoesPrevisao row needs a CodProjetosEtapas; with no
        // cascade, a stage that still has such rows cannot be deleted.
        this.HasMany(e => e.crm_TAB_ProjetosEtapasAlteracoesPrevisao)
            .WithRequired(e => e.crm_TAB_ProjetosEtapas)
            .HasForeignKey(e => e.CodProjetosEtapas)
            .WillCascadeOnDelete(false);
    }
}

}

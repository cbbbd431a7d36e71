/*
 * Maps risk types onto crm.TAB_ProjetosRiscosTipos, keyed by Cod, as the principal of the project
 * risks.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_ProjetosRiscosTiposMap : EntityTypeConfiguration<crm_TAB_ProjetosRiscosTipos>
    {
        public crm_TAB_ProjetosRiscosTiposMap()
        {

            this.ToTable("TAB_ProjetosRiscosTipos", "crm");
            this.HasKey(s => s.Cod);

            // Each risk requires a type through a non-nullable CodProjetosRiscosTipos. With
            // cascade off, a type still used by any risk cannot be deleted in the database.
            this.HasMany(e => e.crm_TAB_ProjetosRiscos)
                    .WithRequired(e => e.crm_TAB_ProjetosRiscosTipos)
                    .HasForeignKey(e => e.CodProjetosRiscosTipos)
                    .WillCascadeOnDelete(false);

        }
    }
}

/*
 * Maps project statuses onto crm.TAB_ProjetosStatus, keyed by Cod, as the required principal for
 * projects.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_ProjetosStatusMap : EntityTypeConfiguration<crm_TAB_ProjetosStatus>
    {
        public crm_TAB_ProjetosStatusMap()
        {

            this.ToTable("TAB_ProjetosStatus", "crm");
            this.HasKey(s => s.Cod);

            // Every project must carry a CodProjetosStatus. Because cascade is off, a status that
            // any project uses is kept from deletion by the foreign key.
            this.HasMany(e => e.crm_TAB_Projetos)
                    .WithRequired(e => e.crm_TAB_ProjetosStatus)
                    .HasForeignKey(e => e.CodProjetosStatus)
                    .WillCascadeOnDelete(false);

        }
    }
}

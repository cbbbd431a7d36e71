/*
 * Configures the SLA entity on crm.TAB_SLA, keyed by Cod. It is the principal of four one-to-many
 * links through CodSLA, three required and one optional.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_SLAMap : EntityTypeConfiguration<crm_TAB_SLA>
    {
        public crm_TAB_SLAMap()
        {

            this.ToTable("TAB_SLA", "crm");
            this.HasKey(s => s.Cod);

            // Activity types, tags and OLAs each need a non-nullable CodSLA. Since cascade is off,
            // an SLA that still has any of them cannot be deleted in the database.
            this.HasMany(e => e.TAB_SLAAtividadesTipos)
                    .WithRequired(e => e.TAB_SLA)
                    .HasForeignKey(e => e.CodSLA)
                    .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_SLATags)
                    .WithRequired(e => e.TAB_SLA)
                    .HasForeignKey(e => e.CodSLA)
                    .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_OLA)
                    .WithRequired(e => e.TAB_SLA)
                    .HasForeignKey(e => e.CodSLA)
                    .WillCascadeOnDelete(false);

            // Activities may have no SLA, so their CodSLA is nullable, and deleting an SLA does
            // not delete its activities.
            this.HasMany(e => e.crm_TAB_Atividades)
                    .WithOptional(e => e.crm_TAB_SLA)
                    .HasForeignKey(e => e.CodSLA)
                    .WillCascadeOnDelete(false);

        }
    }
}

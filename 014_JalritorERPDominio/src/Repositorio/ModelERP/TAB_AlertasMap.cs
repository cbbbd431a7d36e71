/*
 * Maps TAB_Alertas to its table, keyed by Cod, and declares two child collections: criteria and
 * recipients. Each child links back to its alert through a required CodAlertas foreign key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_AlertasMap : EntityTypeConfiguration<TAB_Alertas>
    {
        public TAB_AlertasMap()
        {
            this.ToTable("TAB_Alertas");
            this.HasKey(s => s.Cod);
            // Each criterion must reference an alert. Because cascade is off, the database does
            // not delete these rows when their alert is deleted.
            this.HasMany(e => e.TAB_AlertasCriterios).WithRequired(e => e.TAB_Alertas).HasForeignKey(e => e.CodAlertas).WillCascadeOnDelete(false);
            this.HasMany(e => e.TAB_AlertasDestinatarios).WithRequired(e => e.TAB_Alertas).HasForeignKey(e => e.CodAlertas).WillCascadeOnDelete(false);

        }
    }
}

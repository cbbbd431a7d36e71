/*
 * Maps TAB_ExpedicaoStatus keyed by Cod and makes it the principal of a required one-to-many
 * relationship with TAB_RotinasAutomaticasFusion via CodExpedicaoStatus. Cascade delete is off, so
 * a status row still referenced there cannot be deleted.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_ExpedicaoStatusMap : EntityTypeConfiguration<TAB_ExpedicaoStatus> {

        public TAB_ExpedicaoStatusMap() {

            // Table & Column Mappings
            this.ToTable("TAB_ExpedicaoStatus");
            this.HasKey(s => s.Cod);

            // Relationships
            this.HasMany(e => e.TAB_RotinasAutomaticasFusion)
                .WithRequired(e => e.TAB_ExpedicaoStatus)
                .HasForeignKey(e => e.CodExpedicaoStatus)
                .WillCascadeOnDelete(false);
        }

    }

}

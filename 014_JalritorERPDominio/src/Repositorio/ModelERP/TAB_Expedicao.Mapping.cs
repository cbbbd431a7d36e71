/*
 * Maps TAB_Expedicao keyed by Cod as the principal of a required one-to-many relationship with
 * TAB_ExpedicaoCanhotos through CodExpedicao. Cascade delete is off, so those dependent rows block
 * deletion of their TAB_Expedicao row.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_ExpedicaoMap : EntityTypeConfiguration<TAB_Expedicao> {

        public TAB_ExpedicaoMap() {

            // Table & Column Mappings
            this.ToTable("TAB_Expedicao");
            this.HasKey(s => s.Cod);

            // Relationships
            this.HasMany(e => e.TAB_ExpedicaoCanhotos)
                .WithRequired(e => e.TAB_Expedicao)
                .HasForeignKey(e => e.CodExpedicao)
                .WillCascadeOnDelete(false);
        }

    }

}

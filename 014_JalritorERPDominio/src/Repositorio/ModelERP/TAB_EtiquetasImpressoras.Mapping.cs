/*
 * Maps TAB_EtiquetasImpressoras keyed by Cod as the principal of a required one-to-many link to
 * TAB_EtiquetasImpressao via CodEtiquetasImpressoras. Every TAB_EtiquetasImpressao row must
 * reference an existing TAB_EtiquetasImpressoras row, and because cascade delete is off, those
 * rows must be removed first.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EtiquetasImpressorasMap : EntityTypeConfiguration<TAB_EtiquetasImpressoras> {

        public TAB_EtiquetasImpressorasMap() {

            // Table & Column Mappings
            this.ToTable("TAB_EtiquetasImpressoras");
            this.HasKey(s => s.Cod);

            // Relationships
            this.HasMany(e => e.TAB_EtiquetasImpressao)
                .WithRequired(e => e.TAB_EtiquetasImpressoras)
                .HasForeignKey(e => e.CodEtiquetasImpressoras)
                .WillCascadeOnDelete(false);


        }

    }

}

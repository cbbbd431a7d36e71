/*
 * Maps TAB_Embalagens to its table keyed by Cod and makes it the principal of a required
 * one-to-many relationship with TAB_ProcessoClassificacaoSementes through the non-nullable
 * CodEmbalagens foreign key. Cascade delete is off, so the database rejects deleting a row that
 * still has dependents instead of removing them.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_EmbalagensMap : EntityTypeConfiguration<TAB_Embalagens> {

        public TAB_EmbalagensMap() {

            // Table & Column Mappings
            this.ToTable("TAB_Embalagens");
            this.HasKey(s => s.Cod);

            // Relationships
            this.HasMany(e => e.TAB_ProcessoClassificacaoSementes)
                .WithRequired(e => e.TAB_Embalagens)
                .HasForeignKey(e => e.CodEmbalagens)
                .WillCascadeOnDelete(false);
        }

    }

}

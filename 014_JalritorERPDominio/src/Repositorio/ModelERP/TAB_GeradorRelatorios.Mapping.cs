/*
 * Maps TAB_GeradorRelatorios keyed by Cod as the principal of two one-to-many relationships,
 * neither of which cascades on delete. The first is optional, so
 * TAB_GeradorRelatoriosVersoes.CodGeradorRelatorios is nullable.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_GeradorRelatoriosMap : EntityTypeConfiguration<TAB_GeradorRelatorios> {

        public TAB_GeradorRelatoriosMap() {

            // Table & Column Mappings
            this.ToTable("TAB_GeradorRelatorios");
            this.HasKey(s => s.Cod);

            // Relationships
            this.HasMany(e => e.TAB_GeradorRelatoriosVersoes)
                .WithOptional(e => e.TAB_GeradorRelatorios)
                .HasForeignKey(e => e.CodGeradorRelatorios)
                .WillCascadeOnDelete(false);

            // Unlike the versions link above, this one is required, so every
            // TAB_NaturezaOperacaoGeradorRelatorios row must carry a CodGeradorRelatorio that
            // references an existing row.
            this.HasMany(e => e.TAB_NaturezaOperacaoGeradorRelatorios)
                .WithRequired(e => e.TAB_GeradorRelatorios)
                .HasForeignKey(e => e.CodGeradorRelatorio)
                .WillCascadeOnDelete(false);
        }
    }

}

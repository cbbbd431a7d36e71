/*
 * Maps TAB_FinanceiroAdiantamentosFormasPagamento keyed by Cod and sets Valor to decimal(15,2),
 * giving up to 13 integer digits. Its link to TAB_FinanceiroTitulos is optional, so
 * CodFinanceiroAdiantamentosFormasPagamento is nullable and a TAB_FinanceiroTitulos row may exist
 * without one. Deletes are not cascaded to those rows.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_FinanceiroAdiantamentosFormasPagamentoMap : EntityTypeConfiguration<TAB_FinanceiroAdiantamentosFormasPagamento> {

        public TAB_FinanceiroAdiantamentosFormasPagamentoMap() {

            // Table & Column Mappings
            this.ToTable("TAB_FinanceiroAdiantamentosFormasPagamento");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(e => e.Valor).HasPrecision(15, 2);

            // Relationships
            this.HasMany(e => e.TAB_FinanceiroTitulos)
                .WithOptional(e => e.TAB_FinanceiroAdiantamentosFormasPagamento)
                .HasForeignKey(e => e.CodFinanceiroAdiantamentosFormasPagamento)
                .WillCascadeOnDelete(false);
        }

    }

}

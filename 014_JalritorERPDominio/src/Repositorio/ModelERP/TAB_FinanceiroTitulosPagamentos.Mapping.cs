/*
 * Maps TAB_FinanceiroTitulosPagamentos keyed by Cod and stores its four amount columns as SQL
 * Server money with precision 19 and scale 4.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_FinanceiroTitulosPagamentosMap : EntityTypeConfiguration<TAB_FinanceiroTitulosPagamentos> {

        public TAB_FinanceiroTitulosPagamentosMap() {

            // Table & Column Mappings
            this.ToTable("TAB_FinanceiroTitulosPagamentos");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");
            // Desconto, Juros and Devolucao share Valor's money type, so all four amounts round to
            // the same four decimal places and can be combined in SQL without type conversion.
            this.Property(e => e.Desconto).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.Juros).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.Devolucao).HasPrecision(19, 4).HasColumnType("money");
        }

    }

}

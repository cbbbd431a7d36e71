/*
 * Maps TAB_FinanceiroTitulosCentrosCusto keyed by Cod and stores Valor in a money column with four
 * decimal places. Under that scale, 10.5 is persisted as 10.5000.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_FinanceiroTitulosCentrosCustoMap : EntityTypeConfiguration<TAB_FinanceiroTitulosCentrosCusto> {

        public TAB_FinanceiroTitulosCentrosCustoMap() {

            // Table & Column Mappings
            this.ToTable("TAB_FinanceiroTitulosCentrosCusto");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");
        }

    }

}

/*
 * Maps TAB_FinanceiroBancosCaixaCentrosCusto keyed by Cod and stores Valor as a SQL Server money
 * column, which has fixed precision 19 and scale 4, matching the declared HasPrecision(19, 4).
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_FinanceiroBancosCaixaCentrosCustoMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaCentrosCusto> {

        public TAB_FinanceiroBancosCaixaCentrosCustoMap() {

            // Table & Column Mappings
            this.ToTable("TAB_FinanceiroBancosCaixaCentrosCusto");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");
        }

    }

}

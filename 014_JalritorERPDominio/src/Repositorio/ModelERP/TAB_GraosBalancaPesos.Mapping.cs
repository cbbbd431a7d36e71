/*
 * Maps TAB_GraosBalancaPesos keyed by Cod and stores Peso as a SQL Server money column. That type
 * has fixed precision 19 and scale 4, so 1234.5 is stored as 1234.5000.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_GraosBalancaPesosMap : EntityTypeConfiguration<TAB_GraosBalancaPesos> {

        public TAB_GraosBalancaPesosMap() {

            // Table & Column Mappings
            this.ToTable("TAB_GraosBalancaPesos");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(e => e.Peso).HasPrecision(19, 4).HasColumnType("money");
        }

    }

}

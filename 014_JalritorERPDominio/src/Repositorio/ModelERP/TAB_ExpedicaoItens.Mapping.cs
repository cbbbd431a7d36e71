/*
 * Maps TAB_ExpedicaoItens keyed by Cod and stores Quantidade and QuantidadeSeparada as SQL Server
 * money columns. A money column keeps exactly four decimal places, so a value such as 2.5 is
 * stored as 2.5000.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_ExpedicaoItensMap : EntityTypeConfiguration<TAB_ExpedicaoItens> {

        public TAB_ExpedicaoItensMap() {

            // Table & Column Mappings
            this.ToTable("TAB_ExpedicaoItens");
            this.HasKey(s => s.Cod);

            // Properties
            this.Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.QuantidadeSeparada).HasPrecision(19, 4).HasColumnType("money");
        }

    }

}

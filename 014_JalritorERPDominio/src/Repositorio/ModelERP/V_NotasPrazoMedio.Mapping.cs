/*
 * Maps V_NotasPrazoMedio to the V_NotasPrazoMedio object keyed by Cod and sets PrazoMedio,
 * PrazoMedioPagamento and Valor to decimal(20,2), which allows up to 18 integer digits.
 */
using System.Data.Entity.ModelConfiguration;

// ReSharper disable RedundantUsingDirective
using System.Linq.Expressions;
// ReSharper restore RedundantUsingDirective

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class V_NotasPrazoMedioMap : EntityTypeConfiguration<V_NotasPrazoMedio> {

        public V_NotasPrazoMedioMap() {

            // Table & Column Mappings
            this.ToTable("V_NotasPrazoMedio");
            // The anonymous-type key holds only Cod, so it configures the same single-column key
            // as HasKey(e => e.Cod).
            this.HasKey(e => new { e.Cod });
            this.Property(e => e.PrazoMedio).HasPrecision(20, 2);
            this.Property(s => s.PrazoMedioPagamento).HasPrecision(20, 2);
            this.Property(s => s.Valor).HasPrecision(20, 2);
        }

    }

}

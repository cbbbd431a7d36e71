/*
 * Maps TAB_ICMSTApuracao to its table keyed on Cod and gives its twelve amount columns a fixed
 * scale. It also ties the record to its adjustment rows and to TAB_ICMSubApuracao rows. Each
 * adjustment must point to a parent, while a TAB_ICMSubApuracao row may have none.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_ICMSTApuracaoMap : EntityTypeConfiguration<TAB_ICMSTApuracao>
    {
        public TAB_ICMSTApuracaoMap()
        {
            this.ToTable("TAB_ICMSTApuracao");
            this.HasKey(s => s.Cod);

            // Each amount here is decimal(15,2), which allows 13 integer digits and 2 decimals, up
            // to 9999999999999.99.
            this.Property(e => e.ValorSaldoCredorAnterior).HasPrecision(15, 2);
            this.Property(e => e.ValorDevolucao).HasPrecision(15, 2);
            this.Property(e => e.ValorRessarcimento).HasPrecision(15, 2);
            this.Property(e => e.ValorOutrosCreditos).HasPrecision(15, 2);
            this.Property(e => e.ValorAjusteCreditos).HasPrecision(15, 2);
            this.Property(e => e.ValorRetencao).HasPrecision(15, 2);
            this.Property(e => e.ValorOutrosDebitos).HasPrecision(15, 2);
            this.Property(e => e.ValorAjustesDebitos).HasPrecision(15, 2);
            this.Property(e => e.ValorSaldoDevedorAntesDeducoes).HasPrecision(15, 2);
            this.Property(e => e.ValorDeducoes).HasPrecision(15, 2);
            this.Property(e => e.ValorIcmsSTRecolher).HasPrecision(15, 2);
            this.Property(e => e.ValorSaldoCredorTransportar).HasPrecision(15, 2);

            // CodICMSTApuracao is required on each adjustment and deletes are not cascaded, so the
            // adjustments must be deleted before their parent.
            this.HasMany(e => e.TAB_ICMSTApuracaoAjustes).WithRequired(e => e.TAB_ICMSTApuracao).HasForeignKey(e => e.CodICMSTApuracao).WillCascadeOnDelete(false);
            // TAB_ICMSubApuracao has a nullable CodICMSTApuracao, so it can exist without this
            // record, and cascade stays off here too.
            this.HasMany(e => e.TAB_ICMSubApuracao).WithOptional(e => e.TAB_ICMSTApuracao).HasForeignKey(e => e.CodICMSTApuracao).WillCascadeOnDelete(false);
        }
    }
}

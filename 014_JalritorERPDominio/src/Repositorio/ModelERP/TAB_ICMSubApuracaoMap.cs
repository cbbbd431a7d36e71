/*
 * Maps TAB_ICMSubApuracao to its table keyed on Cod and gives its eleven amount columns a fixed
 * scale. It also links the record to its adjustment rows, and the adjustment mapping in turn ties
 * each of those rows to its document rows.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_ICMSubApuracaoMap : EntityTypeConfiguration<TAB_ICMSubApuracao>
    {
        public TAB_ICMSubApuracaoMap()
        {
            this.ToTable("TAB_ICMSubApuracao");
            this.HasKey(s => s.Cod);

            // All eleven amounts are decimal(15,2), which allows at most 13 digits before the
            // point and 2 after it.
            this.Property(e => e.ValorTotalDebitos).HasPrecision(15, 2);
            this.Property(e => e.ValorTotalAjusteDebitos).HasPrecision(15, 2);
            this.Property(e => e.ValorEstornoCreditos).HasPrecision(15, 2);
            this.Property(e => e.ValorTotalCreditos).HasPrecision(15, 2);
            this.Property(e => e.ValorTotalAjusteCreditos).HasPrecision(15, 2);
            this.Property(e => e.ValorEstornoDebitos).HasPrecision(15, 2);
            this.Property(e => e.ValorSaldoCredorAnterior).HasPrecision(15, 2);
            this.Property(e => e.ValorSaldoDevedorApurado).HasPrecision(15, 2);
            this.Property(e => e.ValorTotalDeducoes).HasPrecision(15, 2);
            this.Property(e => e.ValorICMSRecolher).HasPrecision(15, 2);
            this.Property(e => e.ValorSaldoCredorTransportar).HasPrecision(15, 2);

            // Each adjustment needs a non-null CodICMSubApuracao and deletes are not cascaded, so
            // deleting a record means first clearing its adjustments and their documents.
            this.HasMany(e => e.TAB_ICMSubApuracaoAjustes).WithRequired(e => e.TAB_ICMSubApuracao).HasForeignKey(e => e.CodICMSubApuracao).WillCascadeOnDelete(false);
        }
    }
}

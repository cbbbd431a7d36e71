/*
 * Maps TAB_ICMApuracao to its table, with Cod as the key, and gives its fifteen value properties
 * decimal(18,2). It also links the entity to its TAB_ICMApuracaoAjustes rows through
 * CodICMApuracao, so an adjustment row cannot exist without its header.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ICMApuracaoMap : EntityTypeConfiguration<TAB_ICMApuracao>
    {

        public TAB_ICMApuracaoMap()
        {
            ToTable("TAB_ICMApuracao");
            HasKey(s => s.Cod);

            // decimal(18,2) leaves 16 digits before the point, three more than the decimal(15,2)
            // used by TAB_ICMApuracaoFCPDIFAL.
            Property(s => s.ValorTotalDebitos)
                .HasPrecision(18,2);

            Property(s => s.ValorAjustesDebitos)
                .HasPrecision(18,2);

            Property(s => s.ValorTotalAjutesDebitos)
                .HasPrecision(18,2);

            Property(s => s.ValorEstornosCreditos)
                .HasPrecision(18,2);

            Property(s => s.ValorTotalCreditos)
                .HasPrecision(18,2);

            Property(s => s.ValorAjustesCreditos)
                .HasPrecision(18,2);

            Property(s => s.ValorTotalAjustesCreditos)
                .HasPrecision(18,2);

            Property(s => s.ValorEstornosDebitos)
                .HasPrecision(18,2);

            Property(s => s.ValorSaldoCredorAnterior)
                .HasPrecision(18,2);

            Property(s => s.ValorSaldoDevedorApurado)
                .HasPrecision(18,2);

            Property(s => s.ValorTotalDeducoes)
                .HasPrecision(18,2);

            Property(s => s.ValorIcmsRecolher)
                .HasPrecision(18,2);

            Property(s => s.ValorSaldoCredorTransportar)
                .HasPrecision(18,2);

            Property(s => s.ValorDebitoExtraApuracao)
                .HasPrecision(18,2);

            Property(s => s.ValorSaldoDevedorTransportar)
                .HasPrecision(18,2);

            // WithRequired makes CodICMApuracao non-nullable. Cascade delete is off, so the
            // foreign key refuses to delete a header that still has adjustment rows, and those
            // rows must be deleted first.
            HasMany(e => e.TAB_ICMApuracaoAjustes)
                .WithRequired(e => e.TAB_ICMApuracao)
                .HasForeignKey(e => e.CodICMApuracao)
                .WillCascadeOnDelete(false);
        }

    }
}

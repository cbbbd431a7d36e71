/*
 * Maps TAB_ICMSubApuracaoAjustes to its table keyed on Cod, sets the scale of ValorAjuste and
 * links each adjustment to its document rows.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_ICMSubApuracaoAjustesMap : EntityTypeConfiguration<TAB_ICMSubApuracaoAjustes>
    {
        public TAB_ICMSubApuracaoAjustesMap()
        {
            this.ToTable("TAB_ICMSubApuracaoAjustes");
            this.HasKey(s => s.Cod);

            // This uses decimal(15,2), the same scale as the other ICMS amounts.
            this.Property(e => e.ValorAjuste).HasPrecision(15, 2);

            // Each document row requires a parent adjustment, and with cascade off the documents
            // must be removed before the adjustment.
            this.HasMany(e => e.TAB_ICMSubApuracaoDocumentos).WithRequired(e => e.TAB_ICMSubApuracaoAjustes).HasForeignKey(e => e.CodICMSubApuracaoAjustes).WillCascadeOnDelete(false);
        }
    }
}

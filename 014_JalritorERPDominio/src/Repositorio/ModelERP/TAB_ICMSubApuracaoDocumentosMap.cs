/*
 * Maps TAB_ICMSubApuracaoDocumentos to its table keyed on Cod, with two numeric columns of
 * different scales.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_ICMSubApuracaoDocumentosMap : EntityTypeConfiguration<TAB_ICMSubApuracaoDocumentos>
    {
        public TAB_ICMSubApuracaoDocumentosMap()
        {
            this.ToTable("TAB_ICMSubApuracaoDocumentos");
            this.HasKey(s => s.Cod);

            this.Property(e => e.ValorAjuste).HasPrecision(15, 2);
            // Quantidade is mapped as money, so 2.5 units is stored as 2.5000 with four decimals,
            // unlike the two decimals of ValorAjuste.
            this.Property(s => s.Quantidade).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}

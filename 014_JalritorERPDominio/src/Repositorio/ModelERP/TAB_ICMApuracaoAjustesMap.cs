/*
 * Maps TAB_ICMApuracaoAjustes to its table keyed by Cod, bounding the amount's precision and the
 * text lengths, and links each adjustment to its documents.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ICMApuracaoAjustesMap : EntityTypeConfiguration<TAB_ICMApuracaoAjustes>
    {
        public TAB_ICMApuracaoAjustesMap()
        {
            ToTable("TAB_ICMApuracaoAjustes");
            HasKey(s => new { s.Cod });
            // decimal(15,2) holds up to 13 integer digits and 2 decimal places.
            Property(e => e.ValorAjuste).HasPrecision(15, 2);
            Property(e => e.CodigoAjuste).HasMaxLength(8);
            Property(e => e.DescricaoAjuste).HasMaxLength(50);

            // Documents require an adjustment through CodICMApuracaoAjuste; with cascade off, an
            // adjustment's documents must go before the adjustment itself.
            HasMany<TAB_ICMApuracaoAjustesDocumentos>(e => e.TAB_ICMApuracaoAjustesDocumentos).WithRequired(e => e.TAB_ICMApuracaoAjustes).HasForeignKey(e => e.CodICMApuracaoAjuste).WillCascadeOnDelete(false);
        }
    }
}

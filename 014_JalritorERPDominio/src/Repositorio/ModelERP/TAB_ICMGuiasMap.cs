/*
 * Maps TAB_ICMGuias to its table keyed by Cod, sets the store type and length limits of its
 * columns, and links each guide to its documents.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ICMGuiasMap : EntityTypeConfiguration<TAB_ICMGuias>
    {
        public TAB_ICMGuiasMap()
        {
            ToTable("TAB_ICMGuias");
            HasKey(s => new { s.Cod });
            // ValorAjuste is stored in a money column rather than the default decimal type.
            Property(s => s.ValorAjuste).HasPrecision(15, 2).HasColumnType("money");
            Property(s => s.CodigoAjuste).HasMaxLength(8);
            Property(s => s.DescricaoComplementar).HasMaxLength(50);
            Property(s => s.DescricaoComplementar2).HasMaxLength(50);
            // Each length cap bounds its string column; NumeroProcesso, for example, allows at
            // most 15 characters.
            Property(s => s.NumeroProcesso).HasMaxLength(15);
            Property(s => s.NumeroDocumentoArrecadacao).HasMaxLength(20);
            Property(s => s.DescricaoResumoProcesso).HasMaxLength(50);
            
            // Documents may have no guide since CodICMGuias is optional; cascade is off, so
            // deleting a guide does not delete its documents.
            HasMany<TAB_ICMGuiasDocumentos>(e => e.TAB_ICMGuiasDocumentos).WithOptional(e => e.TAB_ICMGuias).HasForeignKey(e => e.CodICMGuias).WillCascadeOnDelete(false);
        }
    }
}

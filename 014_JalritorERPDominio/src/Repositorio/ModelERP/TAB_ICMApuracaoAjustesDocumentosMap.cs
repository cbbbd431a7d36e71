/*
 * Entity Framework mapping for TAB_ICMApuracaoAjustesDocumentos, keyed on Cod, fixing the decimal
 * size of the ValorAjuste column.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ICMApuracaoAjustesDocumentosMap : EntityTypeConfiguration<TAB_ICMApuracaoAjustesDocumentos>
    {
        public TAB_ICMApuracaoAjustesDocumentosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ICMApuracaoAjustesDocumentos");

            //Chave primária.
            this.HasKey(s => s.Cod);
            // Precision 15, scale 2 leaves 13 integer digits, e.g. 1234.56.
            this.Property(e => e.ValorAjuste)
                .HasPrecision(15, 2);
        }
    }
}

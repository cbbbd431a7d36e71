/*
 * Configures the Entity Framework mapping for TAB_NotasImpostosProvenienteDocumentoFiscal: the
 * same-named table, key Cod, and explicit decimal precision for its three amount columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_NotasImpostosProvenienteDocumentoFiscalMap : EntityTypeConfiguration<TAB_NotasImpostosProvenienteDocumentoFiscal>
    {
        public TAB_NotasImpostosProvenienteDocumentoFiscalMap()
        {
            this.ToTable("TAB_NotasImpostosProvenienteDocumentoFiscal");
            this.HasKey(s => s.Cod);
            // Precision 5,2 leaves three integer digits, so 999.99 is the largest rate that fits.
            Property(e => e.Aliquota).HasPrecision(5, 2);
            Property(e => e.Valor).HasPrecision(15, 2);
            Property(e => e.ValorBase).HasPrecision(15, 2);
        }
    }
}

/*
 * Maps TAB_ClientesProdutosPrecos to its table with Cod as key and fixes the precision of Preco.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesProdutosPrecosMap : EntityTypeConfiguration<TAB_ClientesProdutosPrecos>
    {
        public TAB_ClientesProdutosPrecosMap()
        {
            ToTable("TAB_ClientesProdutosPrecos");
            this.HasKey(s => s.Cod);
            // Precision 16, scale 4 leaves 12 digits before the point, so 123456789012.3456 is the
            // widest value that fits.
            this.Property(e => e.Preco).HasPrecision(16, 4);
        }
    }
}

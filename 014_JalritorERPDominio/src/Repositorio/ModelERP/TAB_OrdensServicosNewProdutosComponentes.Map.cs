/*
 * Maps TAB_OrdensServicosNewProdutosComponentes to its table, keyed on Cod, with a high-precision
 * decimal quantity.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_OrdensServicosNewProdutosComponentesMap : EntityTypeConfiguration<TAB_OrdensServicosNewProdutosComponentes>
    {
        public TAB_OrdensServicosNewProdutosComponentesMap()
        {
            this.ToTable("TAB_OrdensServicosNewProdutosComponentes");
            this.HasKey(s => s.Cod);
            // Precision 23,10 leaves 13 integer digits and 10 fractional digits, so quantities as
            // small as 0.0000000001 keep their value.
            Property(e => e.Quantidade).HasPrecision(23, 10).HasColumnType("decimal");
        }
    }
}

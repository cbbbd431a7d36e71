/*
 * Maps TAB_ProdutosKitPrecos to its table, keyed on Cod, storing Preco with precision 19,4, so
 * prices keep four decimal places.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosKitPrecosMap : EntityTypeConfiguration<TAB_ProdutosKitPrecos>
    {
        public TAB_ProdutosKitPrecosMap()
        {
            this.ToTable("TAB_ProdutosKitPrecos");
            this.HasKey(s => s.Cod);
            Property(e => e.Preco).HasPrecision(19, 4);
        }
    }
}

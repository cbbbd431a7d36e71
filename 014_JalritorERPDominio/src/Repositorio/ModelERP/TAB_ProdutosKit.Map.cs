/*
 * Maps TAB_ProdutosKit to its table, keyed on Cod, with a four-decimal quantity and a required
 * list of kit prices.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosKitMap : EntityTypeConfiguration<TAB_ProdutosKit>
    {
        public TAB_ProdutosKitMap()
        {
            this.ToTable("TAB_ProdutosKit");
            this.HasKey(s => s.Cod);
            Property(e => e.Quantidade).HasPrecision(19, 4);
            // Each price row must carry CodProdutosKit, and cascade is off, so deleting a kit
            // doesn't remove its prices.
            HasMany(e => e.TAB_ProdutosKitPrecos).WithRequired(e => e.TAB_ProdutosKit).HasForeignKey(e => e.CodProdutosKit).WillCascadeOnDelete(false);
        }
    }
}

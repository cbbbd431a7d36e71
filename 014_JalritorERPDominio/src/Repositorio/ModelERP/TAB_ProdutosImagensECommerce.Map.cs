/*
 * Binds the TAB_ProdutosImagensECommerce entity to its same-named table for Entity Framework,
 * keyed on Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosImagensECommerceMap : EntityTypeConfiguration<TAB_ProdutosImagensECommerce>
    {
        public TAB_ProdutosImagensECommerceMap()
        {
            this.ToTable("TAB_ProdutosImagensECommerce");
            this.HasKey(X => X.Cod);
        }
    }
}

/*
 * Maps TAB_ProdutosEcommerceAnuncios to its table, keyed by Cod, and links it to its variants.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProdutosEcommerceAnunciosMap : EntityTypeConfiguration<TAB_ProdutosEcommerceAnuncios>
    {
        public TAB_ProdutosEcommerceAnunciosMap()
        {
            ToTable("TAB_ProdutosEcommerceAnuncios");

            HasKey(s => s.Cod);

            // Each variant must name its ad through CodProdutosEcommerceAnuncios; with cascade
            // off, the database refuses to delete an ad while variants still point to it.
            HasMany(e => e.TAB_ProdutosEcommerceAnunciosVariantes).WithRequired(e => e.TAB_ProdutosEcommerceAnuncios).HasForeignKey(e => e.CodProdutosEcommerceAnuncios).WillCascadeOnDelete(false);
        }
    }

}

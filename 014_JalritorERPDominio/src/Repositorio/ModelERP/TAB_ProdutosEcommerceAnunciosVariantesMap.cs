/*
 * Maps TAB_ProdutosEcommerceAnunciosVariantes to the table of the same name, keyed by Cod; its
 * link to the ad is configured on the ad's side.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProdutosEcommerceAnunciosVariantesMap : EntityTypeConfiguration<TAB_ProdutosEcommerceAnunciosVariantes>
    {
        public TAB_ProdutosEcommerceAnunciosVariantesMap()
        {
            ToTable("TAB_ProdutosEcommerceAnunciosVariantes");

            HasKey(s => s.Cod);
        }
    }

}

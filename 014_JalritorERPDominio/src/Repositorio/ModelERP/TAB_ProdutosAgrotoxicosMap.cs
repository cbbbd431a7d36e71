/*
 * Maps the TAB_ProdutosAgrotoxicos entity to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProdutosAgrotoxicosMap : EntityTypeConfiguration<TAB_ProdutosAgrotoxicos>
    {

        public TAB_ProdutosAgrotoxicosMap()
        {
            ToTable("TAB_ProdutosAgrotoxicos");

            HasKey(s => s.Cod);
        }
    }

}

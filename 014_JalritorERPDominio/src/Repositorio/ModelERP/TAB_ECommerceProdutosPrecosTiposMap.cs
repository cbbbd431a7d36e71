/*
 * Maps TAB_ECommerceProdutosPrecosTipos to the table of the same name and sets Cod as its primary
 * key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ECommerceProdutosPrecosTiposMap : EntityTypeConfiguration<TAB_ECommerceProdutosPrecosTipos>
    {

        public TAB_ECommerceProdutosPrecosTiposMap()
        {
            ToTable("TAB_ECommerceProdutosPrecosTipos");

            HasKey(s => s.Cod);
        }
    }

}

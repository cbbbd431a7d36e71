/*
 * Entity Framework mapping that points TAB_ProdutosECommerceCatalogos at its table and declares
 * Cod as its primary key; nothing else is set.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosECommerceCatalogosMap : EntityTypeConfiguration<TAB_ProdutosECommerceCatalogos>
    {
        public TAB_ProdutosECommerceCatalogosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosECommerceCatalogos");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

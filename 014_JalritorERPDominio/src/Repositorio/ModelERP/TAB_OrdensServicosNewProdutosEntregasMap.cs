/*
 * Maps TAB_OrdensServicosNewProdutosEntregas to the table of the same name with Cod as primary
 * key; no column or relationship settings are added.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_OrdensServicosNewProdutosEntregasMap

    internal class TAB_OrdensServicosNewProdutosEntregasMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdensServicosNewProdutosEntregas>
    {
        public TAB_OrdensServicosNewProdutosEntregasMap()
        {
            // Primary Key
            this.ToTable("TAB_OrdensServicosNewProdutosEntregas");
            this.HasKey(s => s.Cod);
            
        }
    }

    #endregion

}

/*
 * Maps crm_TAB_AtividadesMatriz to crm.TAB_AtividadesMatriz keyed by Cod; both its optional parent
 * links are configured by the parent maps.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesMatrizMap : EntityTypeConfiguration<crm_TAB_AtividadesMatriz>
    {
        public crm_TAB_AtividadesMatrizMap()
        {
            this.ToTable("TAB_AtividadesMatriz", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

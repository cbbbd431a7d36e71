/*
 * Maps crm_TAB_AtividadesTags to table TAB_AtividadesTags in the crm schema, keyed by the Cod
 * property.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesTagsMap : EntityTypeConfiguration<crm_TAB_AtividadesTags>
    {
        public crm_TAB_AtividadesTagsMap()
        {
            this.ToTable("TAB_AtividadesTags", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

/*
 * Maps crm_TAB_AtividadesCards to table TAB_AtividadesCards in the crm schema, using Cod as the
 * single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesCardsMap : EntityTypeConfiguration<crm_TAB_AtividadesCards>
    {
        public crm_TAB_AtividadesCardsMap()
        {
            this.ToTable("TAB_AtividadesCards", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

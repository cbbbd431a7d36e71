/*
 * Maps crm_TAB_AtividadesAlteracoesPrevisao to table TAB_AtividadesAlteracoesPrevisao in schema
 * crm with Cod as primary key; its required CodAtividades link is configured in
 * crm_TAB_AtividadesMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesAlteracoesPrevisaoMap : EntityTypeConfiguration<crm_TAB_AtividadesAlteracoesPrevisao>
    {
        public crm_TAB_AtividadesAlteracoesPrevisaoMap()
        {
            this.ToTable("TAB_AtividadesAlteracoesPrevisao", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

/*
 * Maps crm_TAB_AtividadesGruposMatrizCriteriosSaida to
 * crm.TAB_AtividadesGruposMatrizCriteriosSaida keyed by Cod; its required
 * CodAtividadesGruposMatriz link is configured in crm_TAB_AtividadesGruposMatrizMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesGruposMatrizCriteriosSaidaMap : EntityTypeConfiguration<crm_TAB_AtividadesGruposMatrizCriteriosSaida>
    {
        public crm_TAB_AtividadesGruposMatrizCriteriosSaidaMap()
        {
            this.ToTable("TAB_AtividadesGruposMatrizCriteriosSaida", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

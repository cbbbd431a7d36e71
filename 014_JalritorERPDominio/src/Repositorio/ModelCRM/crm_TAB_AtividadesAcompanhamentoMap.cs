/*
 * Maps the crm_TAB_AtividadesAcompanhamento entity to table TAB_AtividadesAcompanhamento in the
 * crm schema, keyed by its Cod property alone.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesAcompanhamentoMap : EntityTypeConfiguration<crm_TAB_AtividadesAcompanhamento>
    {
        public crm_TAB_AtividadesAcompanhamentoMap()
        {
            this.ToTable("TAB_AtividadesAcompanhamento", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

/*
 * Maps crm_TAB_AtividadesGruposTags to table TAB_AtividadesGruposTagS in the crm schema, with Cod
 * as primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesGruposTagsMap : EntityTypeConfiguration<crm_TAB_AtividadesGruposTags>
    {
        public crm_TAB_AtividadesGruposTagsMap()
        {
            this.ToTable("TAB_AtividadesGruposTagS", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

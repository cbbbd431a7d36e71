/*
 * Maps crm_TAB_ProjetosAlteracoesPrevisao to table TAB_ProjetosAlteracoesPrevisao in the crm
 * schema, keyed by Cod alone.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_ProjetosAlteracoesPrevisaoMap : EntityTypeConfiguration< crm_TAB_ProjetosAlteracoesPrevisao>
    {
        public crm_TAB_ProjetosAlteracoesPrevisaoMap()
        {
            this.ToTable("TAB_ProjetosAlteracoesPrevisao", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

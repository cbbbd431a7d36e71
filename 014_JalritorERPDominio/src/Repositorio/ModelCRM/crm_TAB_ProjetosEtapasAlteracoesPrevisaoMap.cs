/*
 * Maps crm_TAB_ProjetosEtapasAlteracoesPrevisao to table TAB_ProjetosEtapasAlteracoesPrevisao in
 * the crm schema, with Cod as its primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_ProjetosEtapasAlteracoesPrevisaoMap : EntityTypeConfiguration<crm_TAB_ProjetosEtapasAlteracoesPrevisao>
    {
        public crm_TAB_ProjetosEtapasAlteracoesPrevisaoMap()
        {
            this.ToTable("TAB_ProjetosEtapasAlteracoesPrevisao", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}

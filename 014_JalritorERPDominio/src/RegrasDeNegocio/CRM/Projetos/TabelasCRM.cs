/*
 * Names six CRM tables, and each member's Description holds the table name without the crm_
 * prefix; for example, crm_TAB_Atividades maps to TAB_Atividades.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public enum TabelasCRM
    {
        /// <summary>
        /// Implicit values 0 to 5 follow declaration order, so the three AlteracoesPrevisao tables
        /// hold 0, 1 and 2, and appending keeps them.
        /// </summary>
        [Description("TAB_AtividadesAlteracoesPrevisao")]
        crm_TAB_AtividadesAlteracoesPrevisao,
        [Description("TAB_ProjetosAlteracoesPrevisao")]
        crm_TAB_ProjetosAlteracoesPrevisao,
        [Description("TAB_ProjetosEtapasAlteracoesPrevisao")]
        crm_TAB_ProjetosEtapasAlteracoesPrevisao,
        [Description("TAB_Atividades")]
        crm_TAB_Atividades,
        [Description("TAB_Projetos")]
        crm_TAB_Projetos,
        [Description("TAB_ProjetosEtapas")]
        crm_TAB_ProjetosEtapas
    }

}

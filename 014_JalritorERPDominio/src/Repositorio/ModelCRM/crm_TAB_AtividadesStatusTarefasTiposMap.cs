/*
 * Maps crm_TAB_AtividadesStatusTarefasTipos to TAB_AtividadesStatusTarefasTipos in schema crm with
 * key Cod; its required status link is declared in crm_TAB_AtividadesStatusMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesStatusTarefasTiposMap : EntityTypeConfiguration<crm_TAB_AtividadesStatusTarefasTipos>
    {
        public crm_TAB_AtividadesStatusTarefasTiposMap()
        {
            ToTable("TAB_AtividadesStatusTarefasTipos", "crm");
            HasKey(s => s.Cod);
        }
    }
}

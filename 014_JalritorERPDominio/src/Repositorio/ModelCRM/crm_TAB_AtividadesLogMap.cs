/*
 * Maps crm_TAB_AtividadesLog to table TAB_AtividadesLog in schema crm with key Cod; its optional
 * status link, through the Status column, is declared in crm_TAB_AtividadesStatusMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesLogMap : EntityTypeConfiguration<crm_TAB_AtividadesLog>
    {
        public crm_TAB_AtividadesLogMap()
        {
            ToTable("TAB_AtividadesLog", "crm");
            HasKey(s => s.Cod);
        }
    }
}

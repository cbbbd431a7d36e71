/*
 * Maps crm_TAB_AtividadesTiposStatus to TAB_AtividadesTiposStatus in schema crm with key Cod; its
 * required type and status links are declared in the other two maps.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesTiposStatusMap : EntityTypeConfiguration<crm_TAB_AtividadesTiposStatus>
    {
        public crm_TAB_AtividadesTiposStatusMap()
        {
            ToTable("TAB_AtividadesTiposStatus", "crm");
            HasKey(s => s.Cod);

        }
    }
}

/*
 * Entity Framework mapping that binds crm_TAB_AtividadesLogTempo to table TAB_AtividadesLogTempo
 * in schema crm, with Cod as its single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesLogTempoMap : EntityTypeConfiguration<crm_TAB_AtividadesLogTempo>
    {
        public crm_TAB_AtividadesLogTempoMap()
        {
            ToTable("TAB_AtividadesLogTempo", "crm");
            HasKey(s => s.Cod);
        }
    }
}

/*
 * Entity Framework mapping that binds crm_TAB_AtividadesHistorico to table TAB_AtividadesHistorico
 * in schema crm, with Cod as its single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesHistoricoMap : EntityTypeConfiguration<crm_TAB_AtividadesHistorico>
    {
        public crm_TAB_AtividadesHistoricoMap()
        {
            ToTable("TAB_AtividadesHistorico", "crm");
            HasKey(s => s.Cod);
        }
    }
}

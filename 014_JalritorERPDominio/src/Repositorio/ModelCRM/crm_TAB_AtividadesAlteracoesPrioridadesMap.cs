/*
 * Entity Framework mapping that binds crm_TAB_AtividadesAlteracoesPrioridades to table
 * TAB_AtividadesAlteracoesPrioridades in schema crm.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesAlteracoesPrioridadesMap : EntityTypeConfiguration<crm_TAB_AtividadesAlteracoesPrioridades>
    {
        public crm_TAB_AtividadesAlteracoesPrioridadesMap()
        {
            ToTable("TAB_AtividadesAlteracoesPrioridades", "crm");
            // Cod is the single-column key; this row's required link to a priority row is declared
            // in crm_TAB_AtividadesPrioridadesMap.
            HasKey(s => s.Cod);
        }
    }
}

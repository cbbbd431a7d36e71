/*
 * Entity Framework mapping that binds crm_TAB_AtividadesCamposEspecificosNew to table
 * TAB_AtividadesCamposEspecificosNew in schema crm.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesCamposEspecificosNewMap : EntityTypeConfiguration<crm_TAB_AtividadesCamposEspecificosNew>
    {
        public crm_TAB_AtividadesCamposEspecificosNewMap()
        {
            ToTable("TAB_AtividadesCamposEspecificosNew", "crm");
            // Cod is the key; this map declares no relationships and no column precision or type
            // settings.
            HasKey(s => s.Cod);
            
        }
    }
}

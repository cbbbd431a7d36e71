/*
 * Entity Framework mapping that binds crm_TAB_AtividadesParticipantes to table
 * TAB_AtividadesParticipantes in schema crm, with Cod as its single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesParticipantesMap : EntityTypeConfiguration<crm_TAB_AtividadesParticipantes>
    {
        public crm_TAB_AtividadesParticipantesMap()
        {
            ToTable("TAB_AtividadesParticipantes", "crm");
            HasKey(s => s.Cod);

        }
    }
}

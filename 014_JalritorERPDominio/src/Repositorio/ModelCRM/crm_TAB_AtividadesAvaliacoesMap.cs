/*
 * Entity Framework mapping that binds crm_TAB_AtividadesAvaliacoes to table
 * TAB_AtividadesAvaliacoes in schema crm, with Cod as its single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesAvaliacoesMap : EntityTypeConfiguration<crm_TAB_AtividadesAvaliacoes>
    {
        public crm_TAB_AtividadesAvaliacoesMap()
        {
            ToTable("TAB_AtividadesAvaliacoes", "crm");
            HasKey(s => s.Cod);
        }
    }
}

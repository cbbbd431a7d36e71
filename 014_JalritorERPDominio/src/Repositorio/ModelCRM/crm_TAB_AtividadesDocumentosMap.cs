/*
 * Entity Framework mapping that binds crm_TAB_AtividadesDocumentos to table
 * TAB_AtividadesDocumentos in schema crm, with Cod as its single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesDocumentosMap : EntityTypeConfiguration<crm_TAB_AtividadesDocumentos>
    {
        public crm_TAB_AtividadesDocumentosMap()
        {
            ToTable("TAB_AtividadesDocumentos", "crm");
            HasKey(s => s.Cod);

        }
    }
}

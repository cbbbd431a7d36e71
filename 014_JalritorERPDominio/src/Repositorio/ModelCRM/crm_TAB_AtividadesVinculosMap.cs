/*
 * Maps crm_TAB_AtividadesVinculos to table TAB_AtividadesVinculos in schema crm.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesVinculosMap : EntityTypeConfiguration<crm_TAB_AtividadesVinculos>
    {
        public crm_TAB_AtividadesVinculosMap()
        {
            ToTable("TAB_AtividadesVinculos", "crm");
            // Composite key: the pair (5, 8) can exist once, while (8, 5) is a separate row.
            HasKey(s => new { s.CodAtividadesAntecessor, s.CodAtividadesSucessor });

        }
    }
}

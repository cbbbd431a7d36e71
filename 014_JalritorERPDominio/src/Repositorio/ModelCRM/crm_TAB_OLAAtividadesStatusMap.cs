/*
 * Maps crm_TAB_OLAAtividadesStatus to crm.TAB_OLAAtividadesStatus keyed on Cod; each row's
 * required CodOLA link is set up from crm_TAB_OLAMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_OLAAtividadesStatus
internal class crm_TAB_OLAAtividadesStatusMap : EntityTypeConfiguration<crm_TAB_OLAAtividadesStatus>
{
    public crm_TAB_OLAAtividadesStatusMap()
    {
        this.ToTable("TAB_OLAAtividadesStatus", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}

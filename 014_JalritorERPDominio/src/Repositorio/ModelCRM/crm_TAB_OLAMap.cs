/*
 * Maps crm_TAB_OLA to crm.TAB_OLA keyed on Cod and makes it the required parent of
 * crm_TAB_OLAAtividadesStatus rows via CodOLA. Deletes do not cascade, so an OLA that still has
 * status rows cannot be removed.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_OLA
internal class crm_TAB_OLAMap : EntityTypeConfiguration<crm_TAB_OLA>
{
    public crm_TAB_OLAMap()
    {
        this.ToTable("TAB_OLA", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.crm_TAB_OLAAtividadesStatus)
            .WithRequired(e => e.crm_TAB_OLA)
            .HasForeignKey(e => e.CodOLA)
            .WillCascadeOnDelete(false);
    }
}

}

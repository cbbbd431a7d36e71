/*
 * Maps TAB_MenuMobile to its table keyed on Cod and to the TAB_UsuariosAcessosMobile rows that
 * reference it.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_MenuMobileMap : EntityTypeConfiguration<TAB_MenuMobile>
    {
        public TAB_MenuMobileMap()
        {
            this.ToTable("TAB_MenuMobile");
            this.HasKey(s => s.Cod);

            // Each access row must name a menu item, and cascade is off, so deleting an item that
            // has accesses fails until those rows are removed.
            this.HasMany(e => e.TAB_UsuariosAcessosMobile).WithRequired(e => e.TAB_MenuMobile).HasForeignKey(e => e.CodMenuMobile).WillCascadeOnDelete(false);
        }
    }
}

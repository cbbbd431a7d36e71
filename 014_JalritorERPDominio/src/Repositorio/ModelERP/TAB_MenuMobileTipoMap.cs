/*
 * Maps TAB_MenuMobileTipo to its table keyed on Cod and to the TAB_MenuMobile entries of that
 * type.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_MenuMobileTipoMap : EntityTypeConfiguration<TAB_MenuMobileTipo>
    {
        public TAB_MenuMobileTipoMap()
        {
            this.ToTable("TAB_MenuMobileTipo");
            this.HasKey(s => s.Cod);

            // CodMenuMobileTipo is required on each entry, and without cascade a type still in use
            // cannot be deleted.
            this.HasMany(e => e.TAB_MenuMobile).WithRequired(e => e.TAB_MenuMobileTipo).HasForeignKey(e => e.CodMenuMobileTipo).WillCascadeOnDelete(false);
        }
    }
}

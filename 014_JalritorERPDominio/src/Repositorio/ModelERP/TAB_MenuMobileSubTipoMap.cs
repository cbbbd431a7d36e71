/*
 * Maps TAB_MenuMobileSubTipo, with Cod as the key, as the required parent of TAB_MenuMobile rows.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_MenuMobileSubTipoMap : EntityTypeConfiguration<TAB_MenuMobileSubTipo>
    {
        public TAB_MenuMobileSubTipoMap()
        {
            ToTable("TAB_MenuMobileSubTipo");
            HasKey(m => m.Cod);

            // On TAB_MenuMobile, the foreign key for this link is the CodMenuMobileTipo column, so
            // queries and inserts must fill that column.
            HasMany(e => e.TAB_MenuMobile)
               .WithRequired(e => e.TAB_MenuMobileSubTipo)
               .HasForeignKey(e => e.CodMenuMobileTipo)
               .WillCascadeOnDelete(false);
        }
    }
}

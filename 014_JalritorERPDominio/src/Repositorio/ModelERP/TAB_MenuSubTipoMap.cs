/*
 * Maps TAB_MenuSubTipo, keyed by Cod, whose report-generator and menu rows may reference a subtype
 * optionally, so their foreign keys accept null.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MenuSubTipoMap : EntityTypeConfiguration<TAB_MenuSubTipo>
    {
        public TAB_MenuSubTipoMap()
        {
            ToTable("TAB_MenuSubTipo");
            HasKey(s => s.Cod);

            // The foreign key here is CodMenuSubTipos, plural, unlike CodMenuSubTipo on menus.
            HasMany(e => e.TAB_GeradorRelatorios).WithOptional(e => e.TAB_MenuSubTipo).HasForeignKey(e => e.CodMenuSubTipos).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Menu).WithOptional(e => e.TAB_MenuSubTipo).HasForeignKey(e => e.CodMenuSubTipo).WillCascadeOnDelete(false);
        }
    }
}

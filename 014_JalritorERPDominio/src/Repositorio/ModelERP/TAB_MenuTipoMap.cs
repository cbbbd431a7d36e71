/*
 * Maps TAB_MenuTipo, keyed by Cod. Report generators, menus and menu subtypes must each reference
 * a type, so their foreign keys are non-nullable.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MenuTipoMap : EntityTypeConfiguration<TAB_MenuTipo>
    {
        public TAB_MenuTipoMap()
        {
            ToTable("TAB_MenuTipo");
            HasKey(s => s.Cod);

            HasMany(e => e.TAB_GeradorRelatorios).WithRequired(e => e.TAB_MenuTipo).HasForeignKey(e => e.CodMenuTipos).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_Menu).WithRequired(e => e.TAB_MenuTipo).HasForeignKey(e => e.CodMenuTipo).WillCascadeOnDelete(false);
            // A menu therefore holds its type directly and can also reach it through its subtype.
            HasMany(e => e.TAB_MenuSubTipo).WithRequired(e => e.TAB_MenuTipo).HasForeignKey(e => e.CodMenuTipo).WillCascadeOnDelete(false);
        }
    }
}

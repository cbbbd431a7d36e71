/*
 * Maps TAB_Menu to its table, keyed by Cod, and declares three required one-to-many links whose
 * child rows reference the menu through CodMenu.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MenuMap : EntityTypeConfiguration<TAB_Menu>
    {
        public TAB_MenuMap()
        {
            ToTable("TAB_Menu");
            HasKey(s => s.Cod);
            // Cascade delete is off, so deleting a menu that still has child rows fails in the
            // database.
            HasMany(e => e.TAB_Acessos).WithRequired(e => e.TAB_Menu).HasForeignKey(e => e.CodMenu).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_UsuariosAcessos).WithRequired(e => e.TAB_Menu).HasForeignKey(e => e.CodMenu).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_UsuariosMenu).WithRequired(e => e.TAB_Menu).HasForeignKey(e => e.CodMenu).WillCascadeOnDelete(false);
        }
    }
}

/*
 * Maps the TAB_UsuariosMenu entity to the same-named table, using Cod as the single-column primary
 * key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosMenuMap : EntityTypeConfiguration<TAB_UsuariosMenu>
    {
        public TAB_UsuariosMenuMap()
        {
            ToTable("TAB_UsuariosMenu");
            HasKey(s => new { s.Cod, });
        }
    }
}

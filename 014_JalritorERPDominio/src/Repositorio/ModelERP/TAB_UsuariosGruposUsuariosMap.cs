/*
 * Maps TAB_UsuariosGruposUsuarios to its table with Cod as key; the TAB_UsuariosGrupos mapping
 * makes its group reference required.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosGruposUsuariosMap : EntityTypeConfiguration<TAB_UsuariosGruposUsuarios>
    {
        public TAB_UsuariosGruposUsuariosMap()
        {
            ToTable("TAB_UsuariosGruposUsuarios");
            HasKey(s => new { s.Cod, });
        }
    }
}

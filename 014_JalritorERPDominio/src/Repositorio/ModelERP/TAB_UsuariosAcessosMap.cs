/*
 * Maps TAB_UsuariosAcessos to its same-named table with Cod as primary key; its group link is set
 * up in the TAB_UsuariosGrupos mapping.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosAcessosMap : EntityTypeConfiguration<TAB_UsuariosAcessos>
    {
        public TAB_UsuariosAcessosMap()
        {
            ToTable("TAB_UsuariosAcessos");
            HasKey(s => new { s.Cod, });
        }
    }
}

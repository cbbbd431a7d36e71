/*
 * Maps TAB_UsuariosGruposCRM to its same-named table keyed by Cod; its optional link to a group is
 * declared in the TAB_UsuariosGrupos mapping.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosGruposCRMMap : EntityTypeConfiguration<TAB_UsuariosGruposCRM>
    {
        public TAB_UsuariosGruposCRMMap()
        {
            ToTable("TAB_UsuariosGruposCRM");
            HasKey(s => new { s.Cod, });
        }
    }
}

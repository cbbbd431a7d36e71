/*
 * Maps TAB_UsuariosEmpresas to its same-named table keyed by Cod; its optional CodUsuariosGrupos
 * link is configured from the group side.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosEmpresasMap : EntityTypeConfiguration<TAB_UsuariosEmpresas>
    {
        public TAB_UsuariosEmpresasMap()
        {
            ToTable("TAB_UsuariosEmpresas");
            HasKey(s => new { s.Cod, });
        }
    }
}

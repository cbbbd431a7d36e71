/*
 * Maps TAB_UsuariosBancos to its same-named table keyed by Cod; its optional CodUsuariosGrupos
 * link is configured from the group side.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosBancosMap : EntityTypeConfiguration<TAB_UsuariosBancos>
    {
        public TAB_UsuariosBancosMap()
        {
            ToTable("TAB_UsuariosBancos");
            HasKey(s => new { s.Cod, });
        }
    }
}

/*
 * Tells Entity Framework that TAB_UsuariosHorasBloqueio lives in the same-named table, identified
 * by the single Cod column.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosHorasBloqueioMap : EntityTypeConfiguration<TAB_UsuariosHorasBloqueio>
    {
        public TAB_UsuariosHorasBloqueioMap()
        {
            ToTable("TAB_UsuariosHorasBloqueio");
            HasKey(s => new { s.Cod, });
        }
    }
}

/*
 * Maps TAB_UsuariosOrdensServicosNewStatus to the table of the same name with Cod as key; its
 * optional CodUsuariosGrupos link is configured in the group mapping.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosOrdensServicosNewStatusMap : EntityTypeConfiguration<TAB_UsuariosOrdensServicosNewStatus>
    {
        public TAB_UsuariosOrdensServicosNewStatusMap()
        {
            ToTable("TAB_UsuariosOrdensServicosNewStatus");
            HasKey(s => new { s.Cod, });
        }
    }
}

/*
 * Maps TAB_UsuariosPedidosStatusLogistica to its same-named table keyed by Cod; its optional link
 * to a group is configured on the group side.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPedidosStatusLogisticaMap : EntityTypeConfiguration<TAB_UsuariosPedidosStatusLogistica>
    {
        public TAB_UsuariosPedidosStatusLogisticaMap()
        {
            ToTable("TAB_UsuariosPedidosStatusLogistica");
            HasKey(s => new { s.Cod, });
        }
    }
}

/*
 * Maps TAB_UsuariosPedidosStatus to the table of the same name in Entity Framework 6, declaring
 * Cod as primary key since convention only finds Id-style names.
 */
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPedidosStatusMap : EntityTypeConfiguration<TAB_UsuariosPedidosStatus>
    {
        public TAB_UsuariosPedidosStatusMap()
        {

            ToTable("TAB_UsuariosPedidosStatus");            
            
            HasKey(s => s.Cod);
            

        }
    }
}

/*
 * Binds the TAB_PedidosConfiguradorCopia entity to its same-named table for Entity Framework,
 * using Cod as the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_PedidosConfiguradorCopiaMap : EntityTypeConfiguration<TAB_PedidosConfiguradorCopia>
    {
        public TAB_PedidosConfiguradorCopiaMap()
        {
            this.ToTable("TAB_PedidosConfiguradorCopia");
            this.HasKey(s => s.Cod);
        }
    }
}

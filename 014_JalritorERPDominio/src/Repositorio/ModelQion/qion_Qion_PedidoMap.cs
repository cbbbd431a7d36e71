/*
 * Maps qion_Qion_Pedido to table Qion_Pedido in schema qion with IdPedido as primary key; nothing
 * else is configured.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_PedidoMap : EntityTypeConfiguration<qion_Qion_Pedido>
    {
        public qion_Qion_PedidoMap()
        {
            // Table
            ToTable("Qion_Pedido", "qion");

            // Primary Key
            HasKey(k => k.IdPedido);
            
        }
    }
}

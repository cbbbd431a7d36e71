/*
 * Maps qion_Qion_PedidoEntrega to table Qion_PedidoEntrega in schema qion, with IdPedidoEntrega as
 * primary key and other columns left to conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_PedidoEntregaMap : EntityTypeConfiguration<qion_Qion_PedidoEntrega>
    {
        public qion_Qion_PedidoEntregaMap()
        {
            // Table
            ToTable("Qion_PedidoEntrega", "qion");

            // Primary Key
            HasKey(k => k.IdPedidoEntrega);
            
        }
    }
}

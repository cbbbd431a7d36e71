/*
 * Maps qion_Qion_PedidoParcela to table Qion_PedidoParcela in schema qion, keyed on
 * IdPedidoParcela, and stores Valor as decimal(18,6), which holds 12 integer digits and 6
 * decimals.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_PedidoParcelaMap : EntityTypeConfiguration<qion_Qion_PedidoParcela>
    {
        public qion_Qion_PedidoParcelaMap()
        {
            // Table
            ToTable("Qion_PedidoParcela", "qion");

            // Primary Key
            HasKey(k => k.IdPedidoParcela);
            
            // Properties
            Property(p => p.Valor).HasPrecision(18, 6);
        }
    }
}

/*
 * Maps qion_Qion_PedidoProduto to table Qion_PedidoProduto in schema qion, with IdPedidoProduto as
 * primary key and other columns left to conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelQion
{
    internal class qion_Qion_PedidoProdutoMap : EntityTypeConfiguration<qion_Qion_PedidoProduto>
    {
        public qion_Qion_PedidoProdutoMap()
        {
            // Table
            ToTable("Qion_PedidoProduto", "qion");

            // Primary Key
            HasKey(k => k.IdPedidoProduto);
            
        }
    }
}

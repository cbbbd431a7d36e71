/*
 * Binds the TAB_ProducoesPedidosItens entity to its same-named table for Entity Framework, with
 * Cod as key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesPedidosItensMap : EntityTypeConfiguration<TAB_ProducoesPedidosItens>
    {
        public TAB_ProducoesPedidosItensMap()
        {
            this.ToTable("TAB_ProducoesPedidosItens");
            this.HasKey(s => s.Cod);
        }
    }
}

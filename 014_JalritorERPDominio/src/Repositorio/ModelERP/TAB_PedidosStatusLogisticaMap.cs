/*
 * Maps TAB_PedidosStatusLogistica to its table, keyed by Cod. It has one required relationship, so
 * each dependent row must reference a status, and cascade delete is off, so deleting a status
 * never removes those rows.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP  
{
internal class TAB_PedidosStatusLogisticaMap : EntityTypeConfiguration<TAB_PedidosStatusLogistica>
{
    public TAB_PedidosStatusLogisticaMap()
    {
        // Primary Key
        this.ToTable("TAB_PedidosStatusLogistica");
        this.HasKey(s => s.Cod);


                // Relationships        
        this.HasMany(e => e.TAB_UsuariosPedidosStatusLogistica)
            .WithRequired(e => e.TAB_PedidosStatusLogistica)
            .HasForeignKey(e => e.CodPedidosStatusLogistica)
            .WillCascadeOnDelete(false);
    }
}
}

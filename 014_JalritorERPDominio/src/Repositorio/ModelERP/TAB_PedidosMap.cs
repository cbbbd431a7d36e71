/*
 * Sets how Entity Framework maps TAB_Pedidos: the table name, Cod as key, four money columns and
 * six one-to-many links to child collections, each keyed by CodPedidos. Three links are required
 * and three optional. Children such as TAB_PedidosItens may be saved without a parent, while
 * TAB_PedidosArquivos rows may not.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_PedidosMap : EntityTypeConfiguration<TAB_Pedidos>
    {
        public TAB_PedidosMap()
        {
            // Table & Column Mappings
            ToTable("TAB_Pedidos");

            //PK
            HasKey(s => s.Cod);





            //precisão dos campos de dinheiro
            this.Property(e => e.Desconto)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Acrescimos and the fields below share the money type, so each keeps at most four
            // decimal places.
            this.Property(e => e.Acrescimos)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.DescontoPercentual)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.ValorFrete)
                .HasPrecision(19, 4)
                .HasColumnType("money");


            // Required link: CodPedidos is non-null. With cascade off, a TAB_Pedidos row cannot be
            // deleted while TAB_PedidosArquivos rows still reference it.
            HasMany(e => e.TAB_PedidosArquivos)
             .WithRequired(e => e.TAB_Pedidos)
             .HasForeignKey(e => e.CodPedidos)
             .WillCascadeOnDelete(false);

            // Optional link: CodPedidos may be null. When the parent is deleted, EF clears it only
            // on children it is tracking.
            HasMany(e => e.TAB_PedidosFormasPagamento)
            .WithOptional(e => e.TAB_Pedidos)
            .HasForeignKey(e => e.CodPedidos)
            .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_PedidosHistoricoNegociacao)
            .WithRequired(e => e.TAB_Pedidos)
            .HasForeignKey(e => e.CodPedidos)
            .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_PedidosItens)
            .WithOptional(e => e.TAB_Pedidos)
            .HasForeignKey(e => e.CodPedidos)
            .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_PedidosPreVenda)
            .WithRequired(e => e.TAB_Pedidos)
            .HasForeignKey(e => e.CodPedidos)
            .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_PedidosRupturas)
            .WithOptional(e => e.TAB_Pedidos)
            .HasForeignKey(e => e.CodPedidos)
            .WillCascadeOnDelete(false);

        }
    }
}

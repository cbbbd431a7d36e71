/*
 * Maps order items to the TAB_PedidosItens table for Entity Framework 6, keyed by Cod. It sets SQL
 * precision and scale for prices, quantities, tax amounts and measurements. It also declares four
 * one-to-many child collections linked through the CodPedidosItens foreign key, each with cascade
 * delete turned off. All settings live in the constructor and take effect once the configuration
 * is registered and the model is built.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PedidosItensMap : EntityTypeConfiguration<TAB_PedidosItens>
    {
        public TAB_PedidosItensMap()
        {
            ToTable(@"TAB_PedidosItens");

            HasKey(s => s.Cod);
            // Precision 16 with scale 8 leaves eight integer digits, so the largest unit value is
            // 99999999.99999999, with twice the decimals of the money columns below.
            Property(e => e.ValorUnidade).HasPrecision(16, 8);
            // The money column type carries scale 4, matching HasPrecision(19, 4), so table prices
            // are stored with at most four decimal places.
            Property(e => e.PrecoTabela).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.PrecoTabelaFlex).HasPrecision(19, 4).HasColumnType("money");
            // Quantity is also money, so fractional quantities keep four decimals, while
            // QuantidadeEntregue below has the same (19, 4) range as a plain decimal.
            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.QuantidadeEntregue).HasPrecision(19, 4);
            Property(e => e.ValorTotal).HasPrecision(19, 4).HasColumnType("money");
            // Scale 6 within precision 9 leaves three integer digits, so percentages run up to
            // 999.999999.
            Property(e => e.PercentualDesconto).HasPrecision(9, 6);
            // Rates use (5, 2), up to 999.99, while their bases and amounts use (15, 2), giving
            // thirteen integer digits plus cents.
            Property(e => e.AliquotaICMS).HasPrecision(5, 2);
            Property(e => e.ValorBaseCalculoICMS).HasPrecision(15, 2);
            Property(e => e.ValorICMS).HasPrecision(15, 2);
            Property(e => e.AliquotaICMSST).HasPrecision(5, 2);
            Property(e => e.ValorBaseCalculoICMST).HasPrecision(15, 2);
            Property(e => e.ValorICMSST).HasPrecision(15, 2);
            Property(e => e.AliquotaICMSFCPST).HasPrecision(5, 2);
            Property(e => e.ValorBaseCalculoICMSFCPST).HasPrecision(15, 2);
            Property(e => e.ValorICMSFCPST).HasPrecision(15, 2);
            // (7, 4) allows values up to 999.9999.
            Property(e => e.MVA).HasPrecision(7, 4);
            Property(e => e.AliquotaIPI).HasPrecision(5, 2);
            Property(e => e.ValorBaseCalculoIPI).HasPrecision(15, 2);
            Property(e => e.ValorIPI).HasPrecision(15, 2);
            Property(e => e.ValorDescontoUnitarioRegraPromocao).HasPrecision(15, 4);
            Property(e => e.Altura).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.Largura).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.Comprimento).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.QuantidadeMedidas).HasPrecision(19, 4).HasColumnType("money");

            // WithRequired makes CodPedidosItens non-nullable for components and phases, and with
            // cascade off the database does not remove them when the item is deleted.
            this.HasMany(e => e.TAB_PedidosItensComponentes)
                .WithRequired(e => e.TAB_PedidosItens)
                .HasForeignKey(e => e.CodPedidosItens)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosItensFasesObra)
                .WithRequired(e => e.TAB_PedidosItens)
                .HasForeignKey(e => e.CodPedidosItens)
                .WillCascadeOnDelete(false);

            // Lots and production links use WithOptional, so their CodPedidosItens is nullable and
            // these rows can exist with no order item.
            this.HasMany(e => e.TAB_PedidosItensLote)
                .WithOptional(e => e.TAB_PedidosItens)
                .HasForeignKey(e => e.CodPedidosItens)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_ProducoesPedidosItens)
                .WithOptional(e => e.TAB_PedidosItens)
                .HasForeignKey(e => e.CodPedidosItens)
                .WillCascadeOnDelete(false);
        }
    }
}

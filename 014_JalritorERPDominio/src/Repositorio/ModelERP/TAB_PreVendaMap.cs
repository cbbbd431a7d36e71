/*
 * Maps pre-sales to the TAB_PreVenda table for Entity Framework 6, keyed by Cod. Freight, total
 * and discount are stored as money columns with four decimals. It declares five child collections,
 * all with cascade delete turned off, so the database leaves child rows in place when a pre-sale
 * is deleted.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PreVendaMap : EntityTypeConfiguration<TAB_PreVenda>
    {
        public TAB_PreVendaMap()
        {
            ToTable(@"TAB_PreVenda");

            HasKey(s => s.Cod);
            Property(s => s.ValorFrete).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.TotalVenda).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.ValorDesconto).HasPrecision(19, 4).HasColumnType("money");

            // Delivery schedules, files, order links and return items must each reference a
            // pre-sale; only delivery schedules name their foreign key CodPreVendas, and the
            // others use CodPreVenda.
            this.HasMany(e => e.TAB_AgendamentoEntregas)
                .WithRequired(e => e.TAB_PreVenda)
                .HasForeignKey(e => e.CodPreVendas)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PreVendaArquivos)
                .WithRequired(e => e.TAB_PreVenda)
                .HasForeignKey(e => e.CodPreVenda)
                .WillCascadeOnDelete(false);

            // Items alone are optional, so a TAB_PreVendaItens row may hold a null CodPreVenda.
            this.HasMany(e => e.TAB_PreVendaItens)
                .WithOptional(e => e.TAB_PreVenda)
                .HasForeignKey(e => e.CodPreVenda)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PedidosPreVenda)
                .WithRequired(e => e.TAB_PreVenda)
                .HasForeignKey(e => e.CodPreVenda)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_PreVendaDevolucaoItens)
                .WithRequired(e => e.TAB_PreVenda)
                .HasForeignKey(e => e.CodPreVenda)
                .WillCascadeOnDelete(false);
        }
    }
}

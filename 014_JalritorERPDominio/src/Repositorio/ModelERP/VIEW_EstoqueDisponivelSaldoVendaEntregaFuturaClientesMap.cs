/*
 * Maps the entity onto the VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes view, giving it a
 * composite key and a money-typed Quantidade.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientesMap :
        EntityTypeConfiguration<VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes>
    {
        public VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientesMap()
        {
            ToTable("VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaClientes");

            // EF needs a key even for a view; rows with the same CodEmpresas, CodProdutos and
            // CodClientes come back as one tracked instance.
            HasKey(s => new {s.CodEmpresas, s.CodProdutos, s.CodClientes});

            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}

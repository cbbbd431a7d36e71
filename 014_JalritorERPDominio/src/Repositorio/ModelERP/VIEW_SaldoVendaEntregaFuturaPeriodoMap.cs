/*
 * Maps the VIEW_SaldoVendaEntregaFuturaPeriodo view as an entity keyed by company, product and
 * issue date, with Saldo typed as money.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_SaldoVendaEntregaFuturaPeriodoMap : EntityTypeConfiguration<VIEW_SaldoVendaEntregaFuturaPeriodo>
    {
        public VIEW_SaldoVendaEntregaFuturaPeriodoMap()
        {
            ToTable("VIEW_SaldoVendaEntregaFuturaPeriodo");

            // DataEmissao is part of the key, so the same CodEmpresas and CodProdutos can appear
            // once for each date.
            HasKey(s => new {s.CodEmpresas, s.CodProdutos, s.DataEmissao});

            Property(e => e.Saldo).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}

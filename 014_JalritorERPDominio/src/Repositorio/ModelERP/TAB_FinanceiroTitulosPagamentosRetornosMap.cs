/*
 * Maps TAB_FinanceiroTitulosPagamentosRetornos by Cod, sizing its two amounts as decimal(15,4) and
 * limiting three text columns.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroTitulosPagamentosRetornosMap : EntityTypeConfiguration<TAB_FinanceiroTitulosPagamentosRetornos>
    {
        public TAB_FinanceiroTitulosPagamentosRetornosMap()
        {
            // table / schema mapping
            this.ToTable("TAB_FinanceiroTitulosPagamentosRetornos");
            this.HasKey(s => s.Cod);
            // Uses the same decimal(15,4) size as the amounts in
            // TAB_FinanceiroTitulosCobrancasRetornosMap.
            this.Property(e => e.ValorPago).HasPrecision(15, 4);
            this.Property(e => e.ValorTitulo).HasPrecision(15, 4);

            // CodigoBarras takes up to 100 characters, and Numero and OcorrenciaCodigoMotivo take
            // 20 and 10, matching their limits in the collection returns.
            this.Property(e => e.CodigoBarras).HasMaxLength(100);
            this.Property(e => e.Numero).HasMaxLength(20);
            this.Property(e => e.OcorrenciaCodigoMotivo).HasMaxLength(10);
        }
    }
}

/*
 * Maps previously withheld ICMS ST and FCP ST figures to TAB_ProdutosICMSSTRetidoAnteriormente
 * with key Cod. Every amount and calculation base shares decimal(15,2). The two rates are
 * narrower, and only the FCP ST rate keeps four decimals.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosICMSSTRetidoAnteriormenteMap : EntityTypeConfiguration<TAB_ProdutosICMSSTRetidoAnteriormente>
    {
        public TAB_ProdutosICMSSTRetidoAnteriormenteMap()
        {
            this.ToTable("TAB_ProdutosICMSSTRetidoAnteriormente");

            this.HasKey(s => s.Cod);

            // The ICMS ST rate is decimal(5,2), so its largest value is 999.99.
            this.Property(e => e.PercentualAliquotaICMSSTRetidoCompra)
                .HasPrecision(5, 2);

            // Amounts and bases use decimal(15,2): 13 integer digits and cents, so
            // 9999999999999.99 is the largest value that fits.
            this.Property(e => e.ValorICMSRetidoCompra)
                .HasPrecision(15, 2);

            this.Property(e => e.ValorICMSSTRetidoCompra)
                .HasPrecision(15, 2);

            this.Property(e => e.ValorBaseCalculoICMSSTRetidoCompra)
                .HasPrecision(15, 2);

            this.Property(e => e.ValorBaseCalculoICMSSTInventario)
                .HasPrecision(15, 2);

            this.Property(e => e.ValorBaseCalculoFCPSTRetidoCompra)
                .HasPrecision(15, 2);

            // The FCP ST rate is decimal(7,4), up to 999.9999. It keeps a rate such as 1.2345
            // whole, while the ICMS ST rate column holds only two decimals.
            this.Property(e => e.PercentualAliquotaFCPSTRetidoCompra)
                .HasPrecision(7, 4);

            this.Property(e => e.ValorFCPSTRetidoCompra)
                .HasPrecision(15, 2);
        }
    }
}

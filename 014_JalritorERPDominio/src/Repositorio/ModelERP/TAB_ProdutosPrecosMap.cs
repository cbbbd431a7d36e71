/*
 * Maps product prices to TAB_ProdutosPrecos with key Cod. Price and cost are sized as money, and
 * two smaller figures use decimal(8,4).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosPrecosMap : EntityTypeConfiguration<TAB_ProdutosPrecos>
    {
        public TAB_ProdutosPrecosMap()
        {
            this.ToTable("TAB_ProdutosPrecos");
            this.HasKey(s => s.Cod);

            // Price and cost use money, which holds 19 digits with 4 decimals.
            this.Property(e => e.Preco)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.Custo)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Embedded freight and maximum discount use decimal(8,4), up to 9999.9999. A 12.5
            // discount is stored as 12.5000.
            this.Property(e => e.ValorFreteEmbutido)
                .HasPrecision(8, 4);

            this.Property(e => e.PercentualDescontoMaximo)
                .HasPrecision(8, 4);
        }
    }
}

/*
 * Maps future sale and purchase balances per product to TAB_ProdutosVendaCompraFutura with key
 * Cod. All four quantity columns use the SQL Server money type, which holds 19 digits with 4
 * decimals.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosVendaCompraFuturaMap : EntityTypeConfiguration<TAB_ProdutosVendaCompraFutura>
    {
        public TAB_ProdutosVendaCompraFuturaMap()
        {
            this.ToTable("TAB_ProdutosVendaCompraFutura");

            this.HasKey(s => s.Cod);

            // The four quantity columns share one type, so values can move between them without
            // changing scale. Each keeps four decimals and can reach about 922 trillion.
            this.Property(e => e.QuantidadeFutura)
                .HasPrecision(19, 4)
                .HasColumnType("money");
            this.Property(e => e.DevolucaoFutura)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Remessa and remessa-return quantities follow the same money sizing as the future
            // quantity and return columns above.
            this.Property(e => e.RemessaFutura)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            this.Property(e => e.DevolucaoRemessaFutura)
                .HasPrecision(19, 4)
                .HasColumnType("money");
        }
    }
}

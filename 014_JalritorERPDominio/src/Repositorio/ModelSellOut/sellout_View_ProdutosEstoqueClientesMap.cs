/*
 * Entity Framework mapping that reads the sellout view of client stock per product, seller and
 * issue date, giving decimal precision for its quantity columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelSellOut
{
    internal class sellout_View_ProdutosEstoqueClientesMap : EntityTypeConfiguration<sellout_View_ProdutosEstoqueClientes>
    {
        public sellout_View_ProdutosEstoqueClientesMap()
        {
            this.ToTable("View_ProdutosEstoqueClientes", "sellout");
            // The view has no single identity column, so these four columns together form the key
            // that Entity Framework uses to tell rows apart.
            this.HasKey(s => new { s.CodClientes, s.CodProdutos, s.CodVendedor, s.DataEmissao });
            // The view's sums get precision 38,4, while EstoqueInformado keeps 19,4, the same as
            // the table's Quantidade.
            this.Property(s => s.Compras).HasPrecision(38, 4);
            this.Property(s => s.Devolucoes).HasPrecision(38, 4);
            this.Property(s => s.EstoqueInformado).HasPrecision(19, 4);
            this.Property(s => s.QuantidadeVendas).HasPrecision(38, 4);
        }
    }
}

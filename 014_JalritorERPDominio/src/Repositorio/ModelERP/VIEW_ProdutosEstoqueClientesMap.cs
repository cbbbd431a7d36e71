/*
 * Maps VIEW_ProdutosEstoqueClientes to its database object with a four-part key, storing current
 * stock as money and the four cost columns as high-precision decimals.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_ProdutosEstoqueClientesMap : EntityTypeConfiguration<VIEW_ProdutosEstoqueClientes>
    {
        public VIEW_ProdutosEstoqueClientesMap()
        {
            ToTable("VIEW_ProdutosEstoqueClientes");
            // Product, company, stock type and client together identify a row, and rows with equal
            // values load as one entity.
            HasKey(s => new { s.CodProdutos, s.CodEmpresas, s.TipoEstoque, s.CodClientes });
            Property(e => e.EstoqueAtual).HasPrecision(19, 4).HasColumnType("money"); ;
            // Precision 38 is the SQL Server decimal maximum, and scale 6 leaves 32 integer
            // digits.
            Property(e => e.Custo).HasPrecision(38, 6);
            Property(e => e.CustoMedio).HasPrecision(38, 6);
            Property(e => e.CustoBaseAVista).HasPrecision(38, 6);
            Property(e => e.CustoCotacaoLiquido).HasPrecision(38, 6);
        }
    }
}

/*
 * Maps VIEW_ProdutosEstoqueLote to its database object, keyed per product, product group, company,
 * stock type and lot, with money stock and decimal(38,6) costs.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_ProdutosEstoqueLoteMap : EntityTypeConfiguration<VIEW_ProdutosEstoqueLote>
    {
        public VIEW_ProdutosEstoqueLoteMap()
        {
            ToTable("VIEW_ProdutosEstoqueLote");
            // The key includes CodProdutosGrupos, so any row that differs only by group loads as
            // its own entity.
            HasKey(s => new { s.CodProdutos, s.CodProdutosGrupos, s.CodEmpresas, s.TipoEstoque, s.Lote });
            Property(e => e.EstoqueAtual).HasPrecision(19, 4).HasColumnType("money"); ;
            // Costs use decimal(38,6), which allows up to 32 integer digits and six decimals.
            Property(e => e.Custo).HasPrecision(38, 6);
            Property(e => e.CustoMedio).HasPrecision(38, 6);
            Property(e => e.CustoBaseAVista).HasPrecision(38, 6);
            Property(e => e.CustoCotacaoLiquido).HasPrecision(38, 6);
        }
    }
}

/*
 * Maps VIEW_ProdutosEstoque to its database object, keyed per product, group, company and stock
 * type, with money stock, decimal(38,6) costs and a decimal minimum stock.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_ProdutosEstoqueMap : EntityTypeConfiguration<VIEW_ProdutosEstoque>
    {
        public VIEW_ProdutosEstoqueMap()
        {
            ToTable("VIEW_ProdutosEstoque");
            // There is no lot or client in the key, so each row stands for one combination of
            // product, group, company and stock type.
            HasKey(s => new { s.CodProdutos, s.CodProdutosGrupos, s.CodEmpresas, s.TipoEstoque});
            Property(e => e.EstoqueAtual).HasPrecision(19, 4).HasColumnType("money"); ;
            Property(e => e.Custo).HasPrecision(38, 6);
            Property(e => e.CustoMedio).HasPrecision(38, 6);
            Property(e => e.CustoBaseAVista).HasPrecision(38, 6);
            Property(e => e.CustoCotacaoLiquido).HasPrecision(38, 6);
            // EstoqueMinimo keeps scale 4 but gets the default decimal type, not the money type
            // used for EstoqueAtual.
            Property(s => s.EstoqueMinimo).HasPrecision(19, 4);
        }
    }
}

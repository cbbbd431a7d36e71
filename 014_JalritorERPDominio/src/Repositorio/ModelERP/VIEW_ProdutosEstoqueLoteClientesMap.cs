/*
 * Maps VIEW_ProdutosEstoqueLoteClientes to its database object, keyed per product, company, stock
 * type, client and lot, with money stock and decimal(38,6) costs.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_ProdutosEstoqueLoteClientesMap : EntityTypeConfiguration<VIEW_ProdutosEstoqueLoteClientes>
    {
        public VIEW_ProdutosEstoqueLoteClientesMap()
        {
            ToTable("VIEW_ProdutosEstoqueLoteClientes");
            // Adding Lote to the key splits one client's stock for a product into a separate
            // entity per lot.
            HasKey(s => new { s.CodProdutos, s.CodEmpresas, s.TipoEstoque, s.CodClientes, s.Lote });
            Property(e => e.EstoqueAtual).HasPrecision(19, 4).HasColumnType("money"); ;
            // Scale 6 keeps six decimals for unit costs, and the 32 integer digits come from 38
            // minus 6.
            Property(e => e.Custo).HasPrecision(38, 6);
            Property(e => e.CustoMedio).HasPrecision(38, 6);
            Property(e => e.CustoBaseAVista).HasPrecision(38, 6);
            Property(e => e.CustoCotacaoLiquido).HasPrecision(38, 6);
        }
    }
}

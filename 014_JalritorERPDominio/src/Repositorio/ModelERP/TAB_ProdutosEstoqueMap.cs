/*
 * Tells Entity Framework 6 how TAB_ProdutosEstoque maps to its table. It sets Cod as the key and
 * gives the quantity and cost columns their SQL types and precision. It also declares the optional
 * one-to-many link to vehicle details, whose CodProdutosEstoque foreign key may be null and which
 * never cascades on delete.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProdutosEstoqueMap : EntityTypeConfiguration<TAB_ProdutosEstoque>
    {
        public TAB_ProdutosEstoqueMap()
        {
            ToTable("TAB_ProdutosEstoque");
            HasKey(s => s.Cod);

            //Propriedades
            Property(e => e.EstoqueAnterior)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Quantity columns use the SQL money type, 19 digits with 4 after the point, so they
            // hold at most four decimal places.
            Property(e => e.EstoqueAtual)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            Property(e => e.EstoqueMinimo)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Cost columns use decimal(20,8): up to 12 digits before the point and 8 after.
            Property(e => e.CustoAnterior)
                .HasPrecision(20, 8);

            Property(e => e.Custo)
                .HasPrecision(20, 8);

            Property(e => e.CustoMedioAnterior)
                .HasPrecision(20, 8);

            Property(e => e.CustoMedio)
                .HasPrecision(20, 8);

            Property(e => e.CustoBaseAVista)
                .HasPrecision(20, 8);

            // The gross quote cost is stored as money with 4 decimals, while the other quote cost
            // columns below use decimal(20,8).
            Property(e => e.CustoCotacaoBruto)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            Property(e => e.CustoCotacaoIPI)
                .HasPrecision(20, 8);

            Property(e => e.CustoCotacaoICMS)
                .HasPrecision(20, 8);

            Property(e => e.CustoCotacaoFrete)
                .HasPrecision(20, 8);

            Property(e => e.CustoCotacaoLiquido)
                .HasPrecision(20, 8);

            Property(e => e.CustoCotacaoVariacao)
                .HasPrecision(20, 8);


            //relações

            HasMany(e => e.TAB_ProdutosVeiculosDetalhes)
                .WithOptional(e => e.TAB_ProdutosEstoque)
                .HasForeignKey(e => e.CodProdutosEstoque)
                .WillCascadeOnDelete(false);

        }
    }
}

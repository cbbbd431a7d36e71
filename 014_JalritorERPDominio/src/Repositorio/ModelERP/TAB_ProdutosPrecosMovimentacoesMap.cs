/*
 * Maps product price movements to TAB_ProdutosPrecosMovimentacoes with key Cod. The price is
 * money, as in TAB_ProdutosPrecos.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;

    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosPrecosMovimentacoesMap : EntityTypeConfiguration<TAB_ProdutosPrecosMovimentacoes>
    {
        public TAB_ProdutosPrecosMovimentacoesMap()
        {
            this.ToTable("TAB_ProdutosPrecosMovimentacoes");

            this.HasKey(s => s.Cod);

            this.Property(e => e.Preco)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Cost here is decimal(15,4), which allows 11 integer digits. That is narrower than
            // the money cost of TAB_ProdutosPrecos, so a cost above 99999999999.9999 would not
            // fit.
            this.Property(e => e.Custo)
                .HasPrecision(15, 4);
        }
    }
}

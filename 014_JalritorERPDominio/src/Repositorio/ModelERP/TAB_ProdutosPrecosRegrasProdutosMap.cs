/*
 * Entity Framework mapping for price-rule products, keyed on Cod; their required, cascade-deleting
 * link to a price rule lives in TAB_ProdutosPrecosRegrasMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasProdutosMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegrasProdutos>
    {
        public TAB_ProdutosPrecosRegrasProdutosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegrasProdutos");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

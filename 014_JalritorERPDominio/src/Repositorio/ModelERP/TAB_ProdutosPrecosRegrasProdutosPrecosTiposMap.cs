/*
 * Entity Framework mapping for TAB_ProdutosPrecosRegrasProdutosPrecosTipos, keyed on Cod;
 * TAB_ProdutosPrecosRegrasMap sets its required CodProdutosPrecoRegras link with cascade delete.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasProdutosPrecosTiposMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegrasProdutosPrecosTipos>
    {
        public TAB_ProdutosPrecosRegrasProdutosPrecosTiposMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegrasProdutosPrecosTipos");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

/*
 * Entity Framework mapping for price-rule product groups, keyed on Cod;
 * TAB_ProdutosPrecosRegrasMap makes each row require a rule and cascade-delete with it.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasProdutosGruposMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegrasProdutosGrupos>
    {
        public TAB_ProdutosPrecosRegrasProdutosGruposMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegrasProdutosGrupos");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

/*
 * Entity Framework mapping for price-rule categories, keyed on Cod; the required, cascading link
 * to its price rule is set in TAB_ProdutosPrecosRegrasMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasCategoriasMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegrasCategorias>
    {
        public TAB_ProdutosPrecosRegrasCategoriasMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegrasCategorias");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

/*
 * Entity Framework mapping for price-rule brands, keyed on Cod; each row needs a price rule and is
 * deleted with it, per TAB_ProdutosPrecosRegrasMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasProdutosMarcasMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegrasProdutosMarcas>
    {
        public TAB_ProdutosPrecosRegrasProdutosMarcasMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegrasProdutosMarcas");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

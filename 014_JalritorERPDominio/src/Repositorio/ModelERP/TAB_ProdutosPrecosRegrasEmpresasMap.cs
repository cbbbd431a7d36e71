/*
 * Entity Framework mapping for price-rule companies, keyed on Cod; its required link to a price
 * rule, with cascade delete, is configured in TAB_ProdutosPrecosRegrasMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasEmpresasMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegrasEmpresas>
    {
        public TAB_ProdutosPrecosRegrasEmpresasMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegrasEmpresas");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

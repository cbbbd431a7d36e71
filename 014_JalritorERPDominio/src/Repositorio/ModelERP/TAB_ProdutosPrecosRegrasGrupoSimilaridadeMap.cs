/*
 * Entity Framework mapping for TAB_ProdutosPrecosRegrasGrupoSimilaridade, keyed on Cod; rows are
 * deleted with their price rule through the cascade set in TAB_ProdutosPrecosRegrasMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosPrecosRegrasGrupoSimilaridadeMap : EntityTypeConfiguration<TAB_ProdutosPrecosRegrasGrupoSimilaridade>
    {
        public TAB_ProdutosPrecosRegrasGrupoSimilaridadeMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosPrecosRegrasGrupoSimilaridade");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}

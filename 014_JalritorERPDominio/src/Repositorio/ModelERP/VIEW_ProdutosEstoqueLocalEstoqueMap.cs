/*
 * Maps the VIEW_ProdutosEstoqueLocalEstoque view as an entity whose key spans five columns, with
 * no precision overrides.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_ProdutosEstoqueLocalEstoqueMap :
        EntityTypeConfiguration<VIEW_ProdutosEstoqueLocalEstoque>
    {
        public VIEW_ProdutosEstoqueLocalEstoqueMap()
        {
            ToTable("VIEW_ProdutosEstoqueLocalEstoque");

            // A row counts as distinct only when all five values differ as a set; rows equal in
            // all five yield one instance.
            HasKey(s => new {s.CodProdutos, s.CodProdutosGrupos, s.CodEmpresas, s.TipoEstoque, s.LocalEstoque});
        }
    }
}

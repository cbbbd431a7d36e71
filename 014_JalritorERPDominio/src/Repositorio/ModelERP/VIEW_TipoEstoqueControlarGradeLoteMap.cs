/*
 * Maps the VIEW_TipoEstoqueControlarGradeLote view as an entity keyed by TipoEstoque and
 * ControlarGradeLote.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_TipoEstoqueControlarGradeLoteMap : EntityTypeConfiguration<VIEW_TipoEstoqueControlarGradeLote>
    {
        public VIEW_TipoEstoqueControlarGradeLoteMap()
        {
            ToTable("VIEW_TipoEstoqueControlarGradeLote");

            // Both columns form the key, so each pair of values maps to one entity.
            HasKey(s => new {s.TipoEstoque, s.ControlarGradeLote});
        }
    }
}

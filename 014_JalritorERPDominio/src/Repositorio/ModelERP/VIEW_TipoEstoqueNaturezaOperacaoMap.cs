/*
 * Maps the VIEW_TipoEstoqueNaturezaOperacao view as an entity with a three-column composite key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_TipoEstoqueNaturezaOperacaoMap : EntityTypeConfiguration<VIEW_TipoEstoqueNaturezaOperacao>
    {
        public VIEW_TipoEstoqueNaturezaOperacaoMap()
        {
            ToTable("VIEW_TipoEstoqueNaturezaOperacao");

            // A row is identified by CodNaturezaOperacao, TipoEstoque and ControlarEstoque
            // together.
            HasKey(s => new {s.CodNaturezaOperacao, s.TipoEstoque, s.ControlarEstoque});
        }
    }
}

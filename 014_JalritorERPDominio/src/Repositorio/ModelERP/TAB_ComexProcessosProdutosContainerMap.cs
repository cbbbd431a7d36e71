/*
 * Maps TAB_ComexProcessosProdutosContainer to its table by Cod and gives Quantidade a fixed
 * decimal size.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ComexProcessosProdutosContainerMap : EntityTypeConfiguration<TAB_ComexProcessosProdutosContainer>
    {
        public TAB_ComexProcessosProdutosContainerMap()
        {
            // table / schema mapping
            this.ToTable("TAB_ComexProcessosProdutosContainer");
            this.HasKey(s => s.Cod);
            // The column is decimal(13,2), which allows at most 11 integer digits and two
            // decimals, for example 12345678901.25.
            this.Property(e => e.Quantidade).HasPrecision(13, 2);
        }
    }
}

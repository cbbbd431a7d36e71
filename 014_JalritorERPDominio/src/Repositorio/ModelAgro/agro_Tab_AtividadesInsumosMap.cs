/*
 * Maps activity inputs to agro.Tab_AtividadesInsumos keyed on Cod and sets the SQL types of two
 * decimal columns.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_Tab_AtividadesInsumosMap : EntityTypeConfiguration<agro_TAB_AtividadesInsumos>
    {
        public agro_Tab_AtividadesInsumosMap()
        {
            this.ToTable("Tab_AtividadesInsumos", "agro");
            this.HasKey(s => s.Cod);
            // Stored as SQL Server money, which keeps four decimal places, so 2.5 is held as
            // 2.5000.
            this.Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
            // decimal(20,8) leaves 12 digits before the point and 8 after it.
            this.Property(e => e.ValorCusto).HasPrecision(20, 8);
        }
    }
}

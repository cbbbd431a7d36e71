/*
 * Maps TAB_NotasItensRateioFreteCTe to its table, keyed on Cod, and stores its four amount columns
 * as SQL Server money.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_NotasItensRateioFreteCTeMap : EntityTypeConfiguration<TAB_NotasItensRateioFreteCTe>
    {
        public TAB_NotasItensRateioFreteCTeMap()
        {
            this.ToTable("TAB_NotasItensRateioFreteCTe");
            this.HasKey(s => s.Cod);
            // The money column type holds four decimal places, and precision 19,4 matches that, so
            // the model and the column agree on scale for every value below.
            this.Property(s => s.ValorFrete).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorICMS).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorPIS).HasPrecision(19, 4).HasColumnType("money");
            this.Property(s => s.ValorCOFINS).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}

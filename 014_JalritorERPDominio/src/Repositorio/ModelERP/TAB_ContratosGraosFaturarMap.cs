/*
 * Maps TAB_ContratosGraosFaturar keyed on Cod and sets how its two decimal columns are stored.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_ContratosGraosFaturar
    internal class TAB_ContratosGraosFaturarMap : EntityTypeConfiguration<TAB_ContratosGraosFaturar>
    {
        public TAB_ContratosGraosFaturarMap()
        {
            this.ToTable("TAB_ContratosGraosFaturar");
            this.HasKey(s => s.Cod);

            // SQL Server money has a fixed precision of 19 and scale of 4, so HasPrecision(19, 4)
            // agrees with the chosen column type.
            this.Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
            this.Property(e => e.ValorUnitario).HasPrecision(20, 8);
        }
    }
}

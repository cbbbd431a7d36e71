/*
 * Maps TAB_ConfiguradorGeralDescontoMaximoPrazoMedio for Entity Framework 6, keyed on Cod, with no
 * relationships. PercentualDescontoMaximo is set explicitly to the SQL Server money column type in
 * addition to precision (6,2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ConfiguradorGeralDescontoMaximoPrazoMedioMap : EntityTypeConfiguration<TAB_ConfiguradorGeralDescontoMaximoPrazoMedio>
    {
        public TAB_ConfiguradorGeralDescontoMaximoPrazoMedioMap()
        {
			this.ToTable("TAB_ConfiguradorGeralDescontoMaximoPrazoMedio");
			this.HasKey<int>(s => s.Cod);

			// Properties
			this.Property(e => e.PercentualDescontoMaximo).HasPrecision(6, 2).HasColumnType("money");

        }
    }
}

/*
 * Maps the M350 payroll contribution entity to its table, keyed on Cod. It stores the payroll
 * total, the exclusions, the calculation base, the contribution and the rate in money columns.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EFDContribuicoesM350Map : EntityTypeConfiguration<TAB_EFDContribuicoesM350>
    {
        public TAB_EFDContribuicoesM350Map() : base()
        {

            ToTable("TAB_EFDContribuicoesM350");
            HasKey(s => s.Cod);

            Property(s => s.ValorTotalFolhaSalario).HasPrecision(15, 2).HasColumnType("money");
            
            Property(s => s.ValorTotalExclusaoBaseCalculo).HasPrecision(15, 2).HasColumnType("money");

            Property(s => s.ValorTotalContribuicaoFolhaSalario).HasPrecision(15, 2).HasColumnType("money");

            Property(s => s.ValorTotalBaseCalculo).HasPrecision(15, 2).HasColumnType("money");

            // AliquotaPIS is a rate but shares the money type of the totals, so a rate of 0.65 is
            // stored as 0.6500.
            Property(s => s.AliquotaPIS).HasPrecision(15, 2).HasColumnType("money");
        }

    }


}

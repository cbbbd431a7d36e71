/*
 * Maps the TAB_ICMApuracaoFCPDIFAL entity to the table of the same name for Entity Framework 6,
 * with Cod as the key, and sets eighteen value columns to decimal(15,2). The constructor only
 * records this configuration. Nothing reaches the database until the class is added to a model
 * builder's configurations and the model is built. The properties form two parallel sets, one
 * ending in Difal and one in FCP, and each set has the same nine balance, debit, credit, deduction
 * and payable values.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ICMApuracaoFCPDIFALMap : EntityTypeConfiguration<TAB_ICMApuracaoFCPDIFAL>
    {
        public TAB_ICMApuracaoFCPDIFALMap()
        {
            ToTable("TAB_ICMApuracaoFCPDIFAL");
            HasKey(s => s.Cod);
            
            // Precision 15 with scale 2 leaves 13 digits before the point, so 9999999999999.99 is
            // the largest value the column can hold.
            Property(e => e.ValorSaldoCredorAnteriorDifal)
                .HasPrecision(15, 2);
                 
            Property(e => e.ValorTotalDebitosDifal)
                .HasPrecision(15, 2);

            Property(e => e.ValorOutrosDebitosDifal)
                .HasPrecision(15, 2);

            Property(e => e.ValorTotalCreditosDifal)
                .HasPrecision(15, 2);

            Property(e => e.ValorOutrosCreditosDifal)
                .HasPrecision(15, 2);

            Property(e => e.ValorSaldoDevedorAntesDeducoesDifal)
                .HasPrecision(15, 2);

            Property(e => e.ValorDeducoesDifal)
                .HasPrecision(15, 2);

            Property(e => e.ValorRecolherDifal)
                .HasPrecision(15, 2);

            Property(e => e.ValorSaldoCredorTransportarDifal)
                .HasPrecision(15, 2);
            

            // The FCP set uses the same decimal(15,2) as the Difal set, so changing one set
            // without the other gives the two sets different ranges.
            Property(e => e.ValorSaldoCredorAnteriorFCP)
                 .HasPrecision(15, 2);

            Property(e => e.ValorTotalDebitosFCP)
                .HasPrecision(15, 2);

            Property(e => e.ValorOutrosDebitosFCP)
                .HasPrecision(15, 2);

            Property(e => e.ValorTotalCreditosFCP)
                .HasPrecision(15, 2);

            Property(e => e.ValorOutrosCreditosFCP)
                .HasPrecision(15, 2);

            Property(e => e.ValorSaldoDevedorAntesDeducoesFCP)
                .HasPrecision(15, 2);

            Property(e => e.ValorRecolherFCP)
                .HasPrecision(15, 2);

            Property(e => e.ValorDeducoesFCP)
                .HasPrecision(15, 2);

            Property(e => e.ValorSaldoCredorTransportarFCP)
                .HasPrecision(15, 2);
        }
    }
}

/*
 * Maps the credit balance entity to its table, keyed on Cod, with four credit amounts held as
 * money.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EFDContribuicoesSaldosCreditosMap : EntityTypeConfiguration<TAB_EFDContribuicoesSaldosCreditos>
    {
        public TAB_EFDContribuicoesSaldosCreditosMap() : base()
        {

            ToTable("TAB_EFDContribuicoesSaldosCreditos");
            HasKey(s => s.Cod);

            // The total, used, previously used and usage amounts share one storage type, so they
            // compare without any scale conversion.
            Property(s => s.ValorCredito).HasPrecision(15, 2).HasColumnType("money");

            Property(s => s.ValorCreditoUsado).HasPrecision(15, 2).HasColumnType("money");

            Property(s => s.ValorCreditoUsadoAnterior).HasPrecision(15, 2).HasColumnType("money");

            Property(s => s.ValorUsado).HasPrecision(15, 2).HasColumnType("money");

        }

    }


}

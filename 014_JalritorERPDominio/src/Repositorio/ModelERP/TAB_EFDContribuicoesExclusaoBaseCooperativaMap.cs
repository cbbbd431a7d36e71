/*
 * Maps the cooperative base-exclusion entity to its table, keyed on Cod, and stores the general
 * and specific exclusion amounts in money columns, which keep four decimal places.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EFDContribuicoesExclusaoBaseCooperativaMap : EntityTypeConfiguration<TAB_EFDContribuicoesExclusaoBaseCooperativa>
    {
        public TAB_EFDContribuicoesExclusaoBaseCooperativaMap() : base()
        {

            ToTable("TAB_EFDContribuicoesExclusaoBaseCooperativa");
            HasKey(s => s.Cod);

            Property(s => s.ValorExclusaoGeral).HasPrecision(15, 2).HasColumnType("money");

            Property(s => s.ValorExclusaoEspecifico).HasPrecision(15, 2).HasColumnType("money");
        }

    }
}

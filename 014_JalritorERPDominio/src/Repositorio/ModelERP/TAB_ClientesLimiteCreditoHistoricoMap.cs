/*
 * Maps the credit-limit history entity to its table by Cod. It fixes the precision of the limit
 * and stores Validade as a date column.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    // TAB_ClientesLimiteCreditoHistorico
    internal class TAB_ClientesLimiteCreditoHistoricoMap : EntityTypeConfiguration<TAB_ClientesLimiteCreditoHistorico>
    {
        public TAB_ClientesLimiteCreditoHistoricoMap()
        {
            // table / schema mapping
            this.ToTable("TAB_ClientesLimiteCreditoHistorico");
            // primary key
            this.HasKey(s => s.Cod);
            // Uses the same 15,2 size as ValorLimiteCredito in TAB_ClientesGrupoEconomicoMap.
            this.Property(e => e.LimiteCredito).HasPrecision(15,2);
            // A date column keeps no time of day, so a value read back has its time at midnight.
            this.Property(e => e.Validade).HasColumnType("date");
        }
    }
}

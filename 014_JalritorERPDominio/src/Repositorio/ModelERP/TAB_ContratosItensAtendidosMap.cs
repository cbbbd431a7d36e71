/*
 * Maps TAB_ContratosItensAtendidos to its table, keyed by Cod, and fixes the decimal precision of
 * its Quantidade and Valor columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosItensAtendidosMap : EntityTypeConfiguration<TAB_ContratosItensAtendidos>
    {
        public TAB_ContratosItensAtendidosMap()
        {
            ToTable("TAB_ContratosItensAtendidos");

            HasKey(s => s.Cod);

            // Precision 13 with scale 2 gives a decimal(13,2) column, so the largest value is
            // 99,999,999,999.99. Valor below uses the same limits.
            Property(e => e.Quantidade)
                .HasPrecision(13, 2);

            Property(e => e.Valor)
                .HasPrecision(13, 2);
        }
    }
}

/*
 * Maps TAB_NotasCentrosCusto to its table, with Cod as the key, and stores Valor in the SQL Server
 * money type, whose four decimal places match the 19,4 precision.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_NotasCentrosCustoMap : EntityTypeConfiguration<TAB_NotasCentrosCusto>
    {
        public TAB_NotasCentrosCustoMap()
        {
            ToTable("TAB_NotasCentrosCusto");
            HasKey(s => s.Cod);

            // vlr decimal(19,4) (money)
            Property(e => e.Valor)
                .HasPrecision(19,4)
                .HasColumnType("money");
        }
    }
}

/*
 * Maps TAB_ConhecimentosTransporteDestinados to the table of the same name, keyed by Cod, with a
 * money column for ValorPrestacao.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ConhecimentosTransporteDestinadosMap : EntityTypeConfiguration<TAB_ConhecimentosTransporteDestinados>
    {

        public TAB_ConhecimentosTransporteDestinadosMap()
        {
            ToTable("TAB_ConhecimentosTransporteDestinados");

            HasKey(s => s.Cod);

            // SQL Server money already holds 19 digits with 4 after the point, so this precision
            // agrees with the column type rather than EF's decimal(18,2) default.
            Property(e => e.ValorPrestacao).HasPrecision(19, 4).HasColumnType("money");
        }
    }

}

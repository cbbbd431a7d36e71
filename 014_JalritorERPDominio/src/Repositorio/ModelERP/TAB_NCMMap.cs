/*
 * Maps TAB_NCM, with Cod as the key, storing DataUltimaAlteracao as a date column and its four
 * rate properties as decimal(5,2).
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_NCMMap : EntityTypeConfiguration<TAB_NCM>
    {

        public TAB_NCMMap()
        {
            ToTable("TAB_NCM");
            HasKey(e => e.Cod);

            // The Date column type drops the time of day, so a value saved with a time reads back
            // at midnight.
            Property(e => e.DataUltimaAlteracao)
                      .HasColumnType("Date");

            // decimal(5,2) tops out at 999.99, so a rate of 12.5 is stored as 12.50.
            Property(e => e.AliquotaFederal)
                .HasPrecision(5, 2);
            
            Property(e => e.AliquotaFederalImportacao)
                .HasPrecision(5, 2);
            
            Property(e => e.AliquotaEstadual)
                .HasPrecision(5, 2);

            Property(e => e.AliquotaMunicipal)
                .HasPrecision(5, 2);


        }


    }
}

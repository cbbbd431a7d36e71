/*
 * Entity Framework mapping for TAB_CulturasGrupos that sets its table and Cod key and gives three
 * price-band values a money column type.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CulturasGruposMap : EntityTypeConfiguration<TAB_CulturasGrupos>
    {
        public TAB_CulturasGruposMap()
        {
            ToTable("TAB_CulturasGrupos");
            HasKey(s => s.Cod);
            // ValorBaixa, ValorMedia and ValorAlta all use SQL Server money (19,4), so each keeps
            // at most four decimal places.
            Property(e => e.ValorBaixa).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.ValorMedia).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.ValorAlta).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}

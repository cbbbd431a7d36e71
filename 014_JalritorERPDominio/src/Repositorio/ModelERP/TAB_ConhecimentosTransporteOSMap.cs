/*
 * Maps the service-order variant of the transport document to its own table with the EF6 fluent
 * API. The constructor sets Cod as the key, ties the entity to financial titles through a separate
 * optional foreign key, and stores its tax amounts and rates as SQL Server money.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConhecimentosTransporteOSMap : EntityTypeConfiguration<TAB_ConhecimentosTransporteOS>
    {
        public TAB_ConhecimentosTransporteOSMap() : base()
        {

            ToTable("TAB_ConhecimentosTransporteOS");
            HasKey(s => s.Cod);

            // Titles point here through CodConhecimentosTransporteOS, which is optional. With
            // cascade off, removing this record leaves its titles in place.
            HasMany(e => e.TAB_FinanceiroTitulos)
                .WithOptional(e => e.TAB_ConhecimentosTransporteOS)
                .HasForeignKey(e => e.CodConhecimentosTransporteOS)
                .WillCascadeOnDelete(false);

            // Rates such as AliqPis use the same money type as the amounts, so a rate of 1.65 is
            // held as 1.6500.
            Property(e => e.AliqPis).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliqCofins).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.BaseCalculoPis).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.BaseCalculoCofins).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorPis).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorCofins).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliquotaInternaUFDestino).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliquotaDifal).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorDiferencialAliquota).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorDiferencialAliquotaUFOrigem).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorDiferencialAliquotaUFDestino).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorFCP).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliquotaFCP).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorFrete).HasPrecision(19, 4).HasColumnType("money");

            // ValorINSS is mapped here and not in the plain transport document mapping.
            Property(e => e.ValorINSS).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorBaseICMS).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorICMS).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorContabil).HasPrecision(19, 4).HasColumnType("money");


        }

    }
}

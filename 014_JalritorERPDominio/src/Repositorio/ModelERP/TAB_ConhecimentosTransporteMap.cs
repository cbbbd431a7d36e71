/*
 * Maps the transport document entity onto its SQL Server table through the Entity Framework 6
 * fluent API. The constructor names the table, sets the key, links the entity to its financial
 * titles and gives each listed decimal amount a money column. Entity Framework applies this only
 * when it builds the model from a context that has the configuration registered.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConhecimentosTransporteMap : EntityTypeConfiguration<TAB_ConhecimentosTransporte>
    {
        public TAB_ConhecimentosTransporteMap() : base()
        {

            ToTable("TAB_ConhecimentosTransporte");
            // Cod alone identifies a row; there is no composite key.
            HasKey(s => s.Cod);

            // One document can own many titles, and a title can exist with no document because
            // CodConhecimentosTransporte is optional; with cascade off, deleting a document does
            // not delete its titles with it.
            HasMany(e => e.TAB_FinanceiroTitulos)
                .WithOptional(e => e.TAB_ConhecimentosTransporte)
                .HasForeignKey(e => e.CodConhecimentosTransporte)
                .WillCascadeOnDelete(false);

            // The money type keeps four decimal places, matching precision 19 and scale 4, so an
            // amount of 10.5 is held as 10.5000.
            Property(e => e.ValorTotalProdutos).HasPrecision(19, 4).HasColumnType("money");

            // The weights use the same money type as the amounts, so they also keep four decimal
            // places.
            Property(e => e.PesoBruto).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.PesoLiquido).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorFrete).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorBaseICMS).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorICMS).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorContabil).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorCargaAverbacao).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliqPis).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliqCofins).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.BaseCalculoPis).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.BaseCalculoCofins).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorPis).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorCofins).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliquotaDifal).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorDiferencialAliquota).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorDiferencialAliquotaUFDestino).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorDiferencialAliquotaUFOrigem).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.ValorFCP).HasPrecision(19, 4).HasColumnType("money");

            Property(e => e.AliquotaFCP).HasPrecision(19, 4).HasColumnType("money");


        }

    }
}

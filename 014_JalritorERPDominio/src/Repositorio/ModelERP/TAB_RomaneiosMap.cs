/*
 * Maps TAB_Romaneios to its table with Cod as key, sets how its moisture, freight and weight
 * fields are stored, and links it one-to-many to TAB_RomaneiosImagens.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RomaneiosMap : EntityTypeConfiguration<TAB_Romaneios>
    {
        public TAB_RomaneiosMap()
        {
            ToTable("TAB_Romaneios");
            HasKey(s => s.Cod);

            // Umidade is money at 19,4, keeping four decimals.
            Property(e => e.Umidade).HasPrecision(19, 4).HasColumnType("money");
            // With no column type given, ValorFreteTonelada maps to decimal(15,2): 13 integer
            // digits and 2 decimals.
            Property(e => e.ValorFreteTonelada).HasPrecision(15, 2);
            // Both gram weights are decimal(15,2) and keep two decimal places.
            Property(e => e.PesoImpurezaGramas).HasPrecision(15, 2).HasColumnType("decimal");
            Property(e => e.PesoArdidoGramas).HasPrecision(15, 2).HasColumnType("decimal");

            // CodRomaneio is nullable on TAB_RomaneiosImagens, and deleting a romaneio does not
            // delete its image rows.
            HasMany(e => e.TAB_RomaneiosImagens).WithOptional(e => e.TAB_Romaneios).HasForeignKey(e => e.CodRomaneio).WillCascadeOnDelete(false);
        }
    }
}

/*
 * Maps TAB_ProducoesSementesInsumos to the table of the same name, keyed by Cod, with limits on
 * lot text and quantities.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ProducoesSementesInsumosMap : EntityTypeConfiguration<TAB_ProducoesSementesInsumos>
    {

        public TAB_ProducoesSementesInsumosMap()
        {
            ToTable("TAB_ProducoesSementesInsumos");

            HasKey(s => s.Cod);

            // Lote is capped at 30 characters; longer values fail EF validation on save.
            Property(e => e.Lote).HasMaxLength(30);
            Property(e => e.Quantidade).HasPrecision(19, 4);
            // QuantidadeDescarte is stored as decimal(19,4), keeping four decimal places.
            Property(e => e.QuantidadeDescarte).HasPrecision(19, 4);
            Property(e => e.Quantidade).HasPrecision(20, 8);
        }
    }

}

/*
 * Maps TAB_SementesTermoAditivoLotes to its table, keyed by Cod, with fixed two-decimal weights.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_SementesTermoAditivoLotesMap : EntityTypeConfiguration<TAB_SementesTermoAditivoLotes>
    {

        public TAB_SementesTermoAditivoLotesMap()
        {
            ToTable("TAB_SementesTermoAditivoLotes");

            HasKey(s => s.Cod);

            // decimal(20,2) keeps 18 integer digits and two decimals, for example 25.50; both
            // weight columns share this definition.
            Property(s => s.PesoEmbalagemOriginal).HasPrecision(20, 2).HasColumnType("decimal");
            Property(s => s.PesoEmbalagemNovo).HasPrecision(20, 2).HasColumnType("decimal");
        }
    }

}

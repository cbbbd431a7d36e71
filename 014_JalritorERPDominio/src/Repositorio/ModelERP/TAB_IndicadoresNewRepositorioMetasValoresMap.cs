/*
 * Maps TAB_IndicadoresNewRepositorioMetasValores to its table, with Cod as the key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_IndicadoresNewRepositorioMetasValoresMap : EntityTypeConfiguration<TAB_IndicadoresNewRepositorioMetasValores>
    {
        public TAB_IndicadoresNewRepositorioMetasValoresMap()
        {
            ToTable("TAB_IndicadoresNewRepositorioMetasValores");
            HasKey(s => s.Cod);

            // decimal(15,4) keeps four decimal places and at most 11 digits before the point,
            // which makes 99999999999.9999 the largest value.
            Property(s => s.ValorMeta)
                .HasPrecision(15, 4);
        }

    }
}

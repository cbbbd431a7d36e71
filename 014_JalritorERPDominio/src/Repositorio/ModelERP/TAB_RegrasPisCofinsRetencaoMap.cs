/*
 * Maps TAB_RegrasPisCofinsRetencao to its table with Cod as key and fixes the storage of its two
 * retention aliquotas.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RegrasPisCofinsRetencaoMap : EntityTypeConfiguration<TAB_RegrasPisCofinsRetencao>
    {
        public TAB_RegrasPisCofinsRetencaoMap()
        {
            ToTable("TAB_RegrasPisCofinsRetencao");
            HasKey(s => s.Cod);

            // Both fields are SQL Server money at precision 19,4, four decimal places, so 1.5 is
            // stored as 1.5000.
            Property(e => e.AliquotaRetencaoPis).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.AliquotaRetencaoCofins).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}

/*
 * Maps TAB_VendasMensal to its table keyed by Cod, storing Quantidade as decimal(15,2) with two
 * decimal places.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_VendasMensalMap : EntityTypeConfiguration<TAB_VendasMensal>
    {
        public TAB_VendasMensalMap()
        {
            ToTable("TAB_VendasMensal");
            HasKey(s => s.Cod);
            Property(e => e.Quantidade).HasPrecision(15, 2);
        }
    }
}

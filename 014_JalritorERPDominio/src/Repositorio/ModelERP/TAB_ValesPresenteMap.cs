/*
 * Maps TAB_ValesPresente to its table keyed by Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ValesPresenteMap : EntityTypeConfiguration<TAB_ValesPresente>
    {
        public TAB_ValesPresenteMap()
        {
            ToTable("TAB_ValesPresente");
            HasKey(s => s.Cod);

            // Precision 15 and scale 2 allow up to 13 integer digits plus two decimals.
            Property(e => e.Valor).HasPrecision(15, 2);
        }
    }
}

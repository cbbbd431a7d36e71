/*
 * Configures how Entity Framework maps TAB_BandeirasCartaoTaxasDebito: it binds the entity to the
 * table of the same name with Cod as the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_BandeirasCartaoTaxasDebitoMap : EntityTypeConfiguration<TAB_BandeirasCartaoTaxasDebito>
    {
        public TAB_BandeirasCartaoTaxasDebitoMap()
        {
            ToTable("TAB_BandeirasCartaoTaxasDebito");

            HasKey(x => x.Cod);
        }
    }
}

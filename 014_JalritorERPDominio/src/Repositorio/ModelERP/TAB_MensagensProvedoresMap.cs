/*
 * Maps the TAB_MensagensProvedores entity to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_MensagensProvedoresMap : EntityTypeConfiguration<TAB_MensagensProvedores>
    {

        public TAB_MensagensProvedoresMap()
        {
            ToTable("TAB_MensagensProvedores");

            HasKey(s => s.Cod);
        }
    }

}

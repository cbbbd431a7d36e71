/*
 * Maps TAB_ConhecimentosTransporteNFes to the table of the same name and sets Cod as its single
 * primary key.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_ConhecimentosTransporteNFesMap : EntityTypeConfiguration<TAB_ConhecimentosTransporteNFes>
    {

        public TAB_ConhecimentosTransporteNFesMap()
        {
            ToTable("TAB_ConhecimentosTransporteNFes");

            HasKey(s => s.Cod);
        }
    }

}

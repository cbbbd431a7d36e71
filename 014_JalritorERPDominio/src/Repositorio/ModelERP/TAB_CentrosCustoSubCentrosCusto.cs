/*
 * Join record that links a TAB_CentrosCusto to a TAB_SubCentrosCusto through required int keys. It
 * holds a byte Situacao and has virtual navigation properties to both sides.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_CentrosCustoSubCentrosCusto
    {
        public TAB_CentrosCustoSubCentrosCusto()
        {
        }

        public int Cod { get; set; }
        public int CodCentrosCusto { get; set; }
        public int CodSubCentrosCusto { get; set; }
        public byte Situacao { get; set; }
        public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
        public virtual TAB_SubCentrosCusto TAB_SubCentrosCusto { get; set; }
    }
}

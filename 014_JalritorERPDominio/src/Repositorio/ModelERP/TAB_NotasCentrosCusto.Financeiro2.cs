// Member of TAB_NotasCentrosCusto that the reports' cost-centre filters read (a note's sub-centre,
// as the titles' and cash entries' cost centres hold it); the map leaves it to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_NotasCentrosCusto
    {
        public int? CodSubCentrosCusto { get; set; }
    }
}

// Member of TAB_ClientesOcorrencias that the automatic message routine writes and filters on (when an
// occurrence was recorded); the map leaves the column to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesOcorrencias
    {
        public System.DateTime? Data { get; set; }
    }
}

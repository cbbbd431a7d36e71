// Members of TAB_OrdensServicosNew that the stock rules (available stock, stock reports) read; the map leaves them to
// EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_OrdensServicosNew
    {
        public string Situacao { get; set; }
    }
}

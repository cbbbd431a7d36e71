// Members of TAB_PreVendaItens that the stock rules (available stock, stock reports) read; the map leaves them to
// EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVendaItens
    {
        public int? CodEmpresas { get; set; }
    }
}

// Members of TAB_ComexProcessosStatus that the import stock analysis report's SQL reads (sta.Descricao,
// the status column of the report); the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ComexProcessosStatus
    {
        public string Descricao { get; set; }
    }
}

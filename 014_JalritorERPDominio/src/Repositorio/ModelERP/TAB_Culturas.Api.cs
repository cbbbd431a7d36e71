// Members of TAB_Culturas that the Web API reads (the mobile app's crops); the map leaves them to
// EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Culturas
    {
        public string Descricao { get; set; }
    }
}

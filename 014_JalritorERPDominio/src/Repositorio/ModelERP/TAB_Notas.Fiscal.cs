// Members of TAB_Notas that the REINF rules read (the series); the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Notas
    {
        public string Serie { get; set; }
    }
}

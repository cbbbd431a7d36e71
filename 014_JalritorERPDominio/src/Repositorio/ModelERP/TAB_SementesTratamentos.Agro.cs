// Member of TAB_SementesTratamentos that the seed additive terms read; the map leaves the column to
// EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_SementesTratamentos
    {
        public string Observacao { get; set; }
    }
}

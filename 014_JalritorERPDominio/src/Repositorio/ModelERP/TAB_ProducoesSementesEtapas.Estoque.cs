// Members of TAB_ProducoesSementesEtapas that the stock rules (available stock, stock reports) read; the map leaves them to
// EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducoesSementesEtapas
    {
        public bool? AtualizaDisponivel { get; set; }
    }
}

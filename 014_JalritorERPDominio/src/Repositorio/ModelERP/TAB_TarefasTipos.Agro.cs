// Member of TAB_TarefasTipos that PesquisarTarefas (RegrasDeNegocio/Tarefas) reads: whether tasks
// of the type may be confirmed; the map leaves the column to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_TarefasTipos
    {
        public bool PermiteConfirmarTarefa { get; set; }
    }
}

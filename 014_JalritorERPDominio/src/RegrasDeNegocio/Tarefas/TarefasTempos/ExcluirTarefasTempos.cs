// Removes a task's time entry.
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.TarefasTempos
{
    public class ExcluirTarefasTempos
    {
        private DataBaseEntities _db;

        public ExcluirTarefasTempos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Marks the entry for removal; the caller's SaveChanges deletes it.
        /// </summary>
        public void Excluir(int cod)
        {
            var tempo = _db.TAB_TarefasTempos.Find(cod);
            if (tempo == null)
                throw new RegraDeNegocioException("Tempo da tarefa não foi encontrado, não foi possível realizar a exclusão.");

            _db.TAB_TarefasTempos.Remove(tempo);
        }
    }
}

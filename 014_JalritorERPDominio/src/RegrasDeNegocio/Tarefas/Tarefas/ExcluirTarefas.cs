// Deletes tasks with what hangs on them.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas
{
    public class ExcluirTarefas
    {
        private DataBaseEntities _db;

        public ExcluirTarefas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int codTarefas, bool persisteEntidade = true)
        {
            Excluir(new List<int> { codTarefas }, persisteEntidade);
        }

        /// <summary>
        /// Deletes each task with its time entries and its Azure DevOps record (neither cascades in
        /// the model). An unknown code is refused and nothing is deleted.
        /// </summary>
        public void Excluir(List<int> codTarefas, bool persisteEntidade = true)
        {
            var tarefas = _db.TAB_Tarefas.Where(t => codTarefas.Contains(t.Cod)).ToList();
            if (tarefas.Count != codTarefas.Distinct().Count())
                throw new RegraDeNegocioException("Tarefa não foi encontrada, não foi possível realizar a exclusão.");

            foreach (var tarefa in tarefas)
            {
                _db.TAB_TarefasTempos.RemoveRange(_db.TAB_TarefasTempos.Where(t => t.CodTarefas == tarefa.Cod).ToList());

                var azure = _db.TAB_TarefasAzureDevops.Find(tarefa.Cod);
                if (azure != null)
                    _db.TAB_TarefasAzureDevops.Remove(azure);

                _db.TAB_Tarefas.Remove(tarefa);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}

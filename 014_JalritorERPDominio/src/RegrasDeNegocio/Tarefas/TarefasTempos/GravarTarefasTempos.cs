// Records a task's time entry.
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.TarefasTempos
{
    public class GravarTarefasTempos
    {
        private DataBaseEntities _db;

        public GravarTarefasTempos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Inserts the entry when its Cod is 0 or less, otherwise updates the stored one. Nothing is
        /// saved here: the change goes out with the caller's SaveChanges. validaStatusTarefa refuses
        /// time on a task that is closed or cancelled; atualizaAnaliticoTarefa keeps the completed
        /// minutes of the task's Azure DevOps record equal to the sum of its entries.
        /// </summary>
        public TAB_TarefasTempos Gravar(Entidades.TarefasTempos tarefaTempo, bool validaStatusTarefa = true, bool atualizaAnaliticoTarefa = true)
        {
            TAB_TarefasTempos tabTempo = new TAB_TarefasTempos();

            if (tarefaTempo.Cod > 0)
            {
                tabTempo = _db.TAB_TarefasTempos.Find(tarefaTempo.Cod);
                if (tabTempo == null)
                    throw new RegraDeNegocioException("Tempo da tarefa não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
            }

            TAB_Tarefas tarefa = tarefaTempo.TAB_Tarefas ?? tabTempo.TAB_Tarefas ?? _db.TAB_Tarefas.Find(tarefaTempo.CodTarefas);
            if (tarefa == null)
                throw new RegraDeNegocioException("Tarefa do tempo não foi encontrada.");

            if (validaStatusTarefa && (tarefa.Concluida || tarefa.CodStatusTarefa == TAB_Tarefas.StatusTarefa.Cancelada))
                throw new RegraDeNegocioException("Não é possível lançar tempo em uma tarefa concluída ou cancelada.");

            if (tarefaTempo.Tempo <= 0)
                throw new RegraDeNegocioException("Tempo da tarefa deve ser maior que zero.");

            tabTempo.TAB_Tarefas = tarefa;
            tabTempo.DataInicio = tarefaTempo.DataInicio;
            tabTempo.HoraInicio = tarefaTempo.HoraInicio;
            tabTempo.DataFim = tarefaTempo.DataFim;
            tabTempo.HoraFim = tarefaTempo.HoraFim;
            tabTempo.Tempo = tarefaTempo.Tempo;

            if (tarefaTempo.Cod > 0)
                _db.Entry(tabTempo).State = System.Data.Entity.EntityState.Modified;
            else
                _db.TAB_TarefasTempos.Add(tabTempo);

            if (atualizaAnaliticoTarefa && tarefa.TAB_TarefasAzureDevops != null)
            {
                // The entries already stored, with this one at its new length.
                int outros = tarefa.Cod > 0
                    ? _db.TAB_TarefasTempos.Where(t => t.CodTarefas == tarefa.Cod && t.Cod != tabTempo.Cod).Sum(t => t.Tempo) ?? 0
                    : 0;
                tarefa.TAB_TarefasAzureDevops.Completed = outros + tarefaTempo.Tempo;
            }

            return tabTempo;
        }
    }
}

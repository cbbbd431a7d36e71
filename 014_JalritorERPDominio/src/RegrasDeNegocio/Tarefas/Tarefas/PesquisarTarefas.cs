/*
 * Reads tasks from the database. It can load one task by key, failing with a business error when
 * it is absent, or check whether a task may still be confirmed.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas
{
    public class PesquisarTarefas
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Reuses the caller's context when given, otherwise creates its own.
        /// </summary>
        public PesquisarTarefas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Find returns an entity tracked by this context, so callers sharing the context can
        /// change and save it.
        /// </summary>
        public TAB_Tarefas Pesquisar(int cod)
        {
            var entTamanho = _db.TAB_Tarefas.Find(cod);
            if (entTamanho == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Tarefa pesquisada não foi encontrada.");

            return entTamanho;
        }

        public bool ConsultarControleConfirmarcaoTarefa(int codTarefa)
        {
            //Torna as querys no modo AsNoTracking para realizar performaces em consultas
            var tarefasQuery = _db.TAB_Tarefas.AsNoTracking();
            var tarefasTipos = _db.TAB_TarefasTipos.AsNoTracking();

            // Inner join on the task type, so a task whose type row is missing yields no result.
            var queriMontagem = tarefasQuery.Join(
                tarefasTipos,
                tar => tar.CodTarefasTipos,
                tip => tip.Cod,
                (tar, tip) => new { tar, tip })
                .Where(h => h.tar.Cod == codTarefa);


            var anonymousType = queriMontagem.Select(h => new
                {
                    h.tip.PermiteConfirmarTarefa,
                    h.tar.CodStatusTarefa
                })
                .FirstOrDefault();

            // True only when the task exists with a matching type, is not yet confirmed, and its
            // type allows confirmation.
            return (anonymousType != null
                && anonymousType.CodStatusTarefa != Repositorio.ModelERP.TAB_Tarefas.StatusTarefa.Confirmada
                && anonymousType.PermiteConfirmarTarefa);
        }
    }
}

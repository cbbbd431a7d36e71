/*
 * Sets an activity's sprint link from a given sprint or, when none is given, from the latest
 * sprint among the activity's tasks. A given sprint is never written if it ends no later than that
 * latest task sprint. A query first picks the task-linked sprint with the latest end date. The
 * method then picks a code, writes it onto the activity row and saves, unless the caller passes
 * persistir false to save later on the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesSprints.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades
{
    public class AtualizarSprintAtividade
    {
        /// <summary>
        /// Context passed in by the caller or created here; sharing one lets a persistir=false
        /// change be saved together with other work.
        /// </summary>
        private DataBaseEntities _db;

        public AtualizarSprintAtividade(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void AtualizarSprint(ConfiguracoesSprint configuracoesSprint, Int32 codAtividades, Boolean persistir = true)
        {
            // Joins the activity's tasks to their sprint configurations and keeps the one with the
            // latest DataFim; null when no task has a sprint.
            var ultimaSprintUsada = (from tf in _db.TAB_Tarefas
                                     join conf in _db.crm_TAB_ConfiguracoesSprint on tf.CodConfiguracoesSprint equals conf.Cod
                                     where tf.CodAtividades == codAtividades
                                     select new
                                     {
                                         Cod = conf.Cod,
                                         DataInicio = conf.DataInicio,
                                         DataFim = conf.DataFim
                                     }).OrderByDescending(x => x.DataFim).
                                     FirstOrDefault();

            var cod = 0;

            // With no sprint given, the activity takes the latest task sprint, or none (cod stays
            // 0) when no task has one.
            if (configuracoesSprint == null)
            {
                if (ultimaSprintUsada != null)
                    cod = ultimaSprintUsada.Cod;
            }
            else
            {
                //sprint informada maior que a sprint usada anteriormente, atualizar codconfiguracoessprint
                if (ultimaSprintUsada != null && configuracoesSprint.DataFim <= ultimaSprintUsada.DataFim)
                    return;

                // Example: the latest task sprint ends on day 30. A given sprint ending on day 30
                // or earlier returned above with no change; one ending on day 45 reaches here and
                // is written.
                cod = configuracoesSprint.Cod;
            }

            var atividades = _db.crm_TAB_Atividades.Find(codAtividades);

            // Zero means "no sprint" and is stored as null, not as code 0.
            if (cod == 0)
                atividades.CodConfiguracoesSprint = null;
            else
                atividades.CodConfiguracoesSprint = cod;


            // Marking the row Modified makes the next SaveChanges on this context write it,
            // whether that happens here or later.
            _db.Entry(atividades).State = System.Data.Entity.EntityState.Modified;

            if (persistir)
                _db.SaveChanges();
        }
    }
}

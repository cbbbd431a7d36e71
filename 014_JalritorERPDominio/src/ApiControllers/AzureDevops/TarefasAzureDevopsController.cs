/*
 * Receives Azure DevOps task work-item notifications by HTTP POST and mirrors them into CRM task
 * records. Each public action calls a private Criar, Editar or Deletar method, which checks the
 * request against the Azure DevOps integration API type and opens its own DataBaseEntities
 * context. Create and edit go through MontaEntidadeTarefa, which turns the work item's parent,
 * assignee, iteration and activity into CRM codes and builds a Tarefa. GravarTarefas saves that
 * Tarefa, and ExcluirTarefas deletes linked tasks. Errors inside the private methods are passed by
 * message to Helpers.TrataErro.
 */
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.ApiControllers.AzureDevops.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesSprints.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAzureDevops.WorkItems;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.AzureDevops
{
    [RoutePrefix("api/AzureDevops/Tarefas")]
    public class TarefasAzureDevopsController : ApiController
    {
        /// <summary>
        /// If an exception escapes Criar, a RegraDeNegocioException is answered with 400 and its
        /// message, and any other exception with 500 and the exception itself.
        /// </summary>
        [HttpPost, Route("Criar")]
        public IHttpActionResult CriarTarefa([FromBody]WorkItemTask_Created workItem_Task)
        {
            try
            {
                this.Criar(workItem_Task);
                return Ok("Tarefa criada com sucesso!");
            }
            catch (RegraDeNegocioException rnEx)
            {
                return BadRequest(rnEx.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Same response mapping as CriarTarefa: 200 with a fixed text, 400 for a business-rule
        /// exception, 500 otherwise.
        /// </summary>
        [HttpPost, Route("Editar")]
        public IHttpActionResult EditarTarefa([FromBody]WorkItemTask_Updated workItem_Task)
        {
            try
            {
                this.Editar(workItem_Task);
                return Ok("Tarefa editada com sucesso!");
            }
            catch (RegraDeNegocioException rnEx)
            {
                return BadRequest(rnEx.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// The payload type is the creation one, and Deletar reads only its WorkItemId.
        /// </summary>
        [HttpPost, Route("Deletar")]
        public IHttpActionResult DeletarTarefa([FromBody]WorkItemTask_Created workItem_Task)
        {
            try
            {
                this.Deletar(workItem_Task);
                return Ok("Tarefa deletada com sucesso!");
            }
            catch (RegraDeNegocioException rnEx)
            {
                return BadRequest(rnEx.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// The caller is validated before any database access. Only the exception message, not the
        /// exception object, reaches Helpers.TrataErro in the catches below.
        /// </summary>
        private void Criar(WorkItemTask_Created workItem_Task)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, new[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();

                var tarefa = MontaEntidadeTarefa(db,
                                                workItem_Task.WorkItemId,
                                                workItem_Task.Parent,
                                                workItem_Task.AssignedTo,
                                                workItem_Task.Iteration,
                                                workItem_Task.Description,
                                                workItem_Task.Activity,
                                                workItem_Task.PrevisaoConclusao,
                                                workItem_Task.PlanningPoker,
                                                workItem_Task.OriginalEstimate,
                                                workItem_Task.Remaining,
                                                workItem_Task.Completed,
                                                workItem_Task.State,
                                                workItem_Task.Tags);

                // A task is stored only when both the assignee and the sprint resolved to nonzero
                // codes. For example, an unmapped assignee gives CodUsuarios 0, so nothing is
                // saved, and the action still answers with the success text.
                if (tarefa.CodUsuarios > 0 && tarefa.CodConfiguracoesSprint > 0)
                    new GravarTarefas(db).Gravar(tarefa);
            }
            catch (RegraDeNegocioException rnEx)
            {
                Helpers.TrataErro<RegraDeNegocioException>(rnEx.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }

        /// <summary>
        /// Brings the CRM copy of a work item in line with its new state: create it, delete it,
        /// close it or reopen it.
        /// </summary>
        private void Editar(WorkItemTask_Updated workItem_Task)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, new[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();
                // An update with no Parent returns before any lookup, so no CRM record is created,
                // changed or removed.
                if(workItem_Task.Parent == null)
                    return;

                // 0 means no CRM task is linked to this work item id yet, because FirstOrDefault
                // on an int yields 0.
                var codTarefa = RetornaCodTarefaCRM(workItem_Task.WorkItemId, db);

                var tarefa = MontaEntidadeTarefa(db,
                                                workItem_Task.WorkItemId,
                                                workItem_Task.Parent,
                                                workItem_Task.AssignedTo,
                                                workItem_Task.Iteration,
                                                workItem_Task.Description,
                                                workItem_Task.Activity,
                                                workItem_Task.PrevisaoConclusao,
                                                workItem_Task.PlanningPoker,
                                                workItem_Task.OriginalEstimate,
                                                workItem_Task.Remaining,
                                                workItem_Task.Completed,
                                                workItem_Task.State,
                                                workItem_Task.Tags);

                // With no linked task, the rule is the same as in Criar: save only when both user
                // and sprint codes are nonzero.
                if (codTarefa == 0)
                {
                    if (tarefa.CodUsuarios > 0 && tarefa.CodConfiguracoesSprint > 0)
                        new GravarTarefas(db).Gravar(tarefa);
                }
                else
                {
                    // A linked task whose assignee or sprint no longer resolves is deleted. Then
                    // AtualizarSprint runs with null and the activity code from the built entity.
                    if(tarefa.CodUsuarios == 0 || tarefa.CodConfiguracoesSprint == 0)
                    {
                        new ExcluirTarefas(db).Excluir(codTarefa);
                        new AtualizarSprintAtividade(db).AtualizarSprint(null, tarefa.CodAtividades);
                    }
                    else if (workItem_Task.State.ToLower() == "closed")
                    {
                        // The new entity carries the existing task's code, marked concluded, with
                        // the closing time taken from the server clock.
                        tarefa.Cod = codTarefa;
                        tarefa.Concluida = true;
                        tarefa.DataFechamento = DateTime.Now;
                        new GravarTarefas(db).Gravar(tarefa);
                    }
                    else
                    {
                        // Any state other than "closed" clears the concluded flag and resets
                        // DataFechamento to DateTime.MinValue.
                        tarefa.Cod = codTarefa;
                        tarefa.Concluida = false;
                        tarefa.DataFechamento = DateTime.MinValue;
                        new GravarTarefas(db).Gravar(tarefa);
                    }
                }
            }
            catch (RegraDeNegocioException rnEx)
            {
                Helpers.TrataErro<RegraDeNegocioException>(rnEx.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }

        /// <summary>
        /// Deletes every CRM task linked to the work item, then updates the sprint of the related
        /// activity.
        /// </summary>
        private void Deletar(WorkItemTask_Created workItem_Task)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, new[] { TipoAPI.Integracao_Azure_Devops });

                var db = new DataBaseEntities();

                // The join keeps only link rows that still have a matching task, and it returns
                // each task code with its activity code.
                var query = from tfa in db.TAB_TarefasAzureDevops
                            join tf in db.TAB_Tarefas on tfa.Cod equals tf.Cod
                            where tfa.IdAzureDevops == workItem_Task.WorkItemId
                            select new { tfa.Cod, tf.CodAtividades };

                var listaCod = query.ToList();
                // When the work item was never linked, nothing is deleted and the action still
                // reports success.
                if (listaCod.Count == 0)
                    return;

                new ExcluirTarefas(db).Excluir(listaCod.Select(x => x.Cod).ToList());
                // Only the first row's activity code is used, and a null activity code becomes 0
                // through GetValueOrDefault.
                new AtualizarSprintAtividade(db).AtualizarSprint(null, listaCod.Select(x => x.CodAtividades.GetValueOrDefault()).FirstOrDefault());
            }
            catch (RegraDeNegocioException rnEx)
            {
                Helpers.TrataErro<RegraDeNegocioException>(rnEx.Message);
            }
            catch (Exception ex)
            {
                Helpers.TrataErro<Exception>(ex.Message);
            }
        }

        /// <summary>
        /// Turns the raw work-item fields into a Tarefa with CRM codes. The activity lookup runs
        /// first and throws when the parent has no CRM activity, so an unknown parent stops the
        /// build before the other lookups. An assignee, sprint or activity type that isn't found is
        /// left as 0 instead.
        /// </summary>
        private Tarefa MontaEntidadeTarefa(DataBaseEntities db,
                                            int workItemId,
                                            string parent,
                                            string assignedTo,
                                            string iteration,
                                            string Description,
                                            string activity,
                                            DateTime previsaoConclusao,
                                            decimal planningPoker,
                                            decimal originalEstimate,
                                            decimal remaining,
                                            decimal completed,
                                            string state,
                                            string tags)
        {
            var atividade = RetornaDadosAtividadeCRM(ConversorHelper.Int(parent), db);
            var codUsuarios = Helpers.RetornaCodUsuarios(assignedTo, db);
            var configuracoesSprint = RetornaConfiguracoesSprint(iteration, db);
            var codTarefasTipos = RetornaCodTarefasTipos(activity, db);
            // Impediment cleanup runs before image handling, and images are adjusted only when
            // some text is left.
            var description = AjustaDescription(Description);

            if (!String.IsNullOrWhiteSpace(description))
                description = Helpers.AjustaImagensTexto(description, db);

            var tarefa = new Tarefa()
            {
                CodTarefasTipos = codTarefasTipos,
                CodAtividades = atividade.Cod,
                CodUsuarios = codUsuarios,
                CodConfiguracoesSprint = configuracoesSprint.Cod,
                CodAtividadesGrupos = atividade.CodAtividadesGrupos, 
                CodContas = atividade.CodContas, 
                CodUsuariosSolicitante = atividade.CodUsuariosSolicitante,
                Texto = description,
                Previsao = previsaoConclusao == DateTime.MinValue ? DateTime.MinValue : previsaoConclusao.Date.AddHours(23).AddMinutes(59),
                EmAtendimento = state.ToLower().Equals("active"),
                TarefaAzureDevops = new TarefaAzureDevops()
                {
                    IdAzureDevops = workItemId,
                    PlanningPoker = planningPoker,
                    OriginalEstimate = originalEstimate,
                    Remaining = remaining,
                    Completed = completed,
                    Tags = tags,
                    ConfiguracoesSprint = configuracoesSprint
                }
            };

            return tarefa;
        }

        /// <summary>
        /// Finds the CRM task code linked to a work item id, or 0 when there is none.
        /// </summary>
        private int RetornaCodTarefaCRM(int idWorkItem, DataBaseEntities db)
        {
            var query = from tf in db.TAB_Tarefas
                        join tfAzure in db.TAB_TarefasAzureDevops on tf.Cod equals tfAzure.Cod
                        where tfAzure.IdAzureDevops == idWorkItem
                        select tf.Cod;

            return query.FirstOrDefault();
        }

        /// <summary>
        /// Projection of the CRM activity fields that are copied into a task. Nullable account and
        /// requester codes are stored as 0.
        /// </summary>
        class Atividade
        {
            public int Cod { get; set; }
            public int CodAtividadesGrupos { get; set; }
            public int CodContas { get; set; }
            public int CodUsuariosSolicitante { get; set; }
        }

        /// <summary>
        /// IntegrarWorkItem maps the parent work item id to a CRM activity code. A result of 0
        /// raises a plain Exception, not a RegraDeNegocioException, so it goes through the general
        /// error path.
        /// </summary>
        private Atividade RetornaDadosAtividadeCRM(int idWorkItemParent, DataBaseEntities db)
        {
            var codAtividades = new IntegrarWorkItem(db).RetornaCodigoAtividadesCRM(idWorkItemParent);

            if (codAtividades == 0)
                throw new Exception("Não foi possível encontrar a atividade do CRM para vincular a task");

            var query = from ati in db.crm_TAB_Atividades
                        where ati.Cod == codAtividades
                        select new Atividade
                        {
                            Cod = ati.Cod,
                            CodAtividadesGrupos = ati.CodAtividadesGrupos,
                            CodContas = ati.CodContas ?? 0,
                            CodUsuariosSolicitante = ati.CodUsuariosSolicitante ?? 0
                        };

            return query.FirstOrDefault();
        }

        private ConfiguracoesSprint RetornaConfiguracoesSprint(string iteration, DataBaseEntities db)
        {
            // Only the last backslash-separated segment of the iteration path is matched:
            // "Projeto\Sprint 12" becomes "Sprint 12", which must equal a sprint Descricao
            // exactly.
            iteration = iteration.Split('\\').LastOrDefault();

            var query = from conf in db.crm_TAB_ConfiguracoesSprint
                        where conf.Descricao.Equals(iteration)
                        select new ConfiguracoesSprint
                        {
                            Cod = conf.Cod,
                            DataInicio = conf.DataInicio,
                            DataFim = conf.DataFim
                        };

            var result = query.FirstOrDefault();
            // An unknown iteration gives a sprint with Cod 0, which blocks saving in Criar and
            // Editar and causes deletion of an existing task in Editar.
            if(result == null)
                return new ConfiguracoesSprint { Cod = 0 };

            return result;
        }

        /// <summary>
        /// Maps an Azure activity name to a task type through crm_TAB_ConfiguracoesTarefas. It
        /// returns 0 when no mapping exists.
        /// </summary>
        private int RetornaCodTarefasTipos(string activity, DataBaseEntities db)
        {
            var query = from conf in db.crm_TAB_ConfiguracoesTarefas
                        where conf.Activity.Equals(activity)
                        select conf.CodTarefasTipos;

            return query.FirstOrDefault();
        }

        /// <summary>
        /// Splits the HTML description at the impediment marker. It keeps the text before the
        /// marker when it has visible content, and keeps the impediment part unless it still holds
        /// the blank template.
        /// </summary>
        private string AjustaDescription(string description)
        {
            var textoFinal = "";

            //retira as linhas com impedimentos
            var indice = description.ToLower().IndexOf("-&gt; impedimento") - 12;
            // The cut starts 12 characters before the marker. A marker at index 40 cuts at 28. A
            // missing marker gives -1 - 12 = -13, which is clamped to 0, so the whole description
            // is treated as the impediment block.
            if (indice < 0)
                indice = 0;

            var txtImpedimento = TextoHelper.Substring(description, indice).Trim();
            var impedimentoSemTags = TextoHelper.RetirarTagHtml(txtImpedimento).Replace("&nbsp;", "").Replace(" ", "").ToLower();

            var txtIncial = "";
            var inicialSemTags = "";
            // With a cut at 0 there is no leading text. Leading text made only of tags, "&nbsp;"
            // or spaces is dropped.
            if (indice > 0)
            {
                txtIncial = TextoHelper.Substring(description, 0, indice).Trim();
                inicialSemTags = TextoHelper.RetirarTagHtml(txtIncial).Replace("&nbsp;", "").Replace(" ", "").ToLower();

                if (!String.IsNullOrWhiteSpace(inicialSemTags))
                    textoFinal += txtIncial;
            }

            // The check runs on lowercased text with tags, "&nbsp;" and spaces removed. So an
            // impediment block still holding the unfilled "Incluído dia: dd/mm/xxxx" template is
            // dropped, and any other impediment text is kept.
            if(!impedimentoSemTags.Contains("incluídodia:dd/mm/xxxx"))
                textoFinal += txtImpedimento.Trim();

            // The result is empty when the description held only the template impediment, and then
            // no image adjustment runs.
            return textoFinal;
        }
    }
}

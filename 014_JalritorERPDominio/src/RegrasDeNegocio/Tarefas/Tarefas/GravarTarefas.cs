/*
 * Saves tasks through one shared Entity Framework context and moves them through confirmation,
 * rescheduling and cancellation. Gravar copies a task model onto a new or fetched TAB_Tarefas row
 * and validates it. When Azure DevOps data is attached, it also stores the linked DevOps row and
 * brings the recorded time entries in line with the DevOps completed minutes. ConfirmarTarefa,
 * ReagendarTarefa and CancelarTarefa load a row by code, check or set its closing fields and call
 * AlterarStatusTarefa; rescheduling then creates a new task through Gravar. Every step here works
 * on the same context, so one SaveChanges commits all pending changes together.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.TarefasTempos;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Tarefas.Tarefas
{
    public class GravarTarefas
    {
        /// <summary>
        /// Context shared by every method here and handed to the time-entry and sprint helpers, so
        /// their pending changes are written by the same SaveChanges.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Passing an existing context lets this work join the caller's pending changes; when null,
        /// a new DataBaseEntities is created.
        /// </summary>
        public GravarTarefas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        /// <summary>
        /// Takes the insert path when tarefa.Cod is 0 or less and the update path otherwise, and
        /// returns the entity in either case. With persisteEntidade false nothing is saved, and the
        /// caller must call SaveChanges on the same context. Throws RegraDeNegocioException when
        /// the code to update is not found.
        /// </summary>
        public TAB_Tarefas Gravar(Entidades.Tarefa tarefa, Boolean persisteEntidade = true)
        {
            try
            {
                //Cria instancia tarefa
                TAB_Tarefas tabTarefas = new TAB_Tarefas();
                Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.Insert;

                //Se código maior que 0 realiza busca para realizar para alteração
                if (tarefa.Cod > 0)
                {
                    // Find returns a tracked row, so the assignments below change it in place.
                    tabTarefas = _db.TAB_Tarefas.Find(tarefa.Cod);
                    if (tabTarefas == null)
                        throw new RegraDeNegocioException("Tarefa não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    tipoValidacao = Util.TipoDeValidacao.Update;
                }
                else
                {
                    // Creation date and time are set only on insert and stay untouched on update.
                    DateTime data = DateTime.Now;
                    tabTarefas.Data = data.Date;
                    tabTarefas.HoraCriacao = data.TimeOfDay;
                }

                //Realiza tratamentos de entidade
                tabTarefas.CodAtividades = tarefa.CodAtividades;
                tabTarefas.CodAtividadesGrupos = tarefa.CodAtividadesGrupos;
                tabTarefas.CodContas = tarefa.CodContas;
                tabTarefas.CodTarefasTipos = tarefa.CodTarefasTipos;
                tabTarefas.CodUsuarios = tarefa.CodUsuarios;
                tabTarefas.CodUsuariosSolicitante = tarefa.CodUsuariosSolicitante;
                tabTarefas.Texto = tarefa.Texto;
                tabTarefas.Titulo = tarefa.Titulo;
                tabTarefas.Previsao = tarefa.Previsao;

                // A blank string leaves the stored end forecast as it is rather than clearing it;
                // the same holds for Estimativa below.
                if (!String.IsNullOrWhiteSpace(tarefa.PrevisaoFim))
                    tabTarefas.PrevisaoFim = ConversorHelper.Date(tarefa.PrevisaoFim);

                tabTarefas.EmAtendimento = tarefa.EmAtendimento;   
                tabTarefas.CodStatusTarefa = tarefa.CodStatusTarefa;
                tabTarefas.CodUsuarioConfirmacaoCancelamentoReagendamento = tarefa.CodUsuarioConfirmacaoCancelamentoReagamento;
                tabTarefas.DataConfirmacaoCancelamentoReagendamento = tarefa.DataConfirmacaoCancelamentoReagamento;
                tabTarefas.Observacao = tarefa.Observacao;

                if (!String.IsNullOrWhiteSpace(tarefa.Estimativa))
                    tabTarefas.Estimativa = ConversorHelper.Date(tarefa.Estimativa);

                // DateTime.MinValue (no close date given, or a reopened task) is stored as no date.
                tabTarefas.DataFechamento = tarefa.DataFechamento == DateTime.MinValue ? (DateTime?)null : tarefa.DataFechamento;
                tabTarefas.Concluida = tarefa.Concluida;

                // Validation runs after every field is copied and before the row is attached or
                // added, so it sees the final values.
                tabTarefas.Validar(tipoValidacao, _db);

                //Se codigo maior que 0 o sistema faz update da entidade se não insert
                if (tarefa.Cod > 0)
                {
                    // Marks the whole row as modified, so every column is written and not only the
                    // changed ones.
                    _db.Entry(tabTarefas).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    _db.TAB_Tarefas.Add(tabTarefas);
                }

                #region TarefaAzureDevops
                //Verifica se entidade de tipo Tarefa enviada pelo usuário é de Azure Devops
                if (tarefa.TarefaAzureDevops != null)
                {
                    tabTarefas.CodConfiguracoesSprint = tarefa.CodConfiguracoesSprint;

                    new AtualizarSprintAtividade(_db).AtualizarSprint(tarefa.TarefaAzureDevops.ConfiguracoesSprint, tarefa.CodAtividades, false);

                    TAB_TarefasAzureDevops tarefasAzureDevops = new TAB_TarefasAzureDevops();

                    //Se código maior que 0 realiza busca para realizar para alteração
                    if(tarefa.Cod > 0)
                    {
                        // The DevOps row is looked up by the task's code; when an existing task
                        // has none, the new empty instance is kept and added below.
                        tarefasAzureDevops = _db.TAB_TarefasAzureDevops.Find(tarefa.Cod) ?? tarefasAzureDevops;
                    }
                    tarefasAzureDevops.IdAzureDevops = tarefa.TarefaAzureDevops.IdAzureDevops;
                    // DevOps values are multiplied by 60 before storing, so 1.5 becomes 90; the
                    // later time comparison treats them as minutes.
                    tarefasAzureDevops.PlanningPoker = ConversorHelper.Int((tarefa.TarefaAzureDevops.PlanningPoker * 60));
                    tarefasAzureDevops.OriginalEstimate = ConversorHelper.Int((tarefa.TarefaAzureDevops.OriginalEstimate * 60));
                    tarefasAzureDevops.Remaining = ConversorHelper.Int((tarefa.TarefaAzureDevops.Remaining * 60));
                    tarefasAzureDevops.Completed = ConversorHelper.Int((tarefa.TarefaAzureDevops.Completed * 60));
                    // Null tags are stored as an empty string.
                    tarefasAzureDevops.Tags = tarefa.TarefaAzureDevops.Tags == null ? "" : tarefa.TarefaAzureDevops.Tags;
                    
                    // A row returned by Find is tracked and is marked Modified. A new instance is
                    // still Detached and is added instead, which also covers an existing task that
                    // had no DevOps row yet.
                    if (tarefa.Cod > 0 && _db.Entry(tarefasAzureDevops).State != System.Data.Entity.EntityState.Detached)
                    {
                        _db.Entry(tarefasAzureDevops).State = System.Data.Entity.EntityState.Modified;
                    }
                    else
                    {
                        _db.TAB_TarefasAzureDevops.Add(tarefasAzureDevops);
                    }
                    // Links the DevOps row to the task so both are saved together.
                    tabTarefas.TAB_TarefasAzureDevops = tarefasAzureDevops;

                    #region Tempo Tarefa Azure
                    //Cria A TarefaTempo
                    TarefasTempos.Entidades.TarefasTempos tarefaTempoAzure = null;
                    DateTime currentDate = DateTime.Now;
                    int tempoTarefaAzureEmMinutos = 0;
                    DateTime dataHoraInicioTarefaAzure = DateTime.MinValue;

                    //Se código maior que 0 realiza busca para realizar para alteração
                    if (tabTarefas.Cod > 0)
                    {
                        // Loads the task's existing time entries as domain objects, mapping null
                        // dates to DateTime.MinValue and null time to 0, in the order the query
                        // returns them. tabTarefas.Cod is 0 for a task not yet saved, so this
                        // branch runs only on update.
                        var tempos = _db.TAB_TarefasTempos.Where(tmp => tmp.CodTarefas == tabTarefas.Cod).Select(tmp => new TarefasTempos.Entidades.TarefasTempos()
                        {
                            Cod = tmp.Cod,
                            CodTarefas = tabTarefas.Cod,
                            DataInicio = tmp.DataInicio ?? DateTime.MinValue,
                            HoraInicio = tmp.HoraInicio,
                            DataFim = tmp.DataFim ?? DateTime.MinValue,
                            HoraFim = tmp.HoraFim,
                            Tempo = tmp.Tempo ?? 0
                        }).ToList();

                        //Realiza variavel de diferença entre a estimativa em minutos de planejado da Azure DevoPs com a estimativa que esta no banco realizando a comparação entre eles
                        var diferenca = tempos.Sum(x => x.Tempo) - (tarefasAzureDevops.Completed ?? 0);

                        //Caso a completado na Azure seja maior que o que ja esta planjado dentro do ERP ele deve lançar a diferença como novo tempo
                        if (diferenca < 0)
                        {
                            // A negative diferenca means DevOps reports more completed time than
                            // the entries hold. For example, entries totalling 60 with 90
                            // completed give -30, and an entry of 30 minutes is recorded ending
                            // now, its start derived by shifting now by the DateDiff result.
                            tempoTarefaAzureEmMinutos = DateHelper.DateDiff(DateHelper.DateInterval.Minute, currentDate, currentDate.AddMinutes(diferenca));
                            dataHoraInicioTarefaAzure = currentDate.AddMinutes(tempoTarefaAzureEmMinutos);

                            tarefaTempoAzure = new TarefasTempos.Entidades.TarefasTempos
                            {
                                TAB_Tarefas = tabTarefas,
                                DataInicio = dataHoraInicioTarefaAzure.Date,
                                HoraInicio = FormatHelper.Hora(dataHoraInicioTarefaAzure),
                                DataFim = currentDate.Date,
                                HoraFim = FormatHelper.Hora(currentDate),
                                Tempo = diferenca * -1
                            };
                            // Written without the status check or the analytic update; every
                            // Azure-driven time write here passes both flags as false.
                            new GravarTarefasTempos(_db).Gravar(tarefaTempoAzure, validaStatusTarefa: false, atualizaAnaliticoTarefa: false);
                        }
                        //Caso a completado na Azure seja menor que o que ja esta planjado dentro do ERP ele deve retirar essa quantidade da última tarefa plaejada
                        else if (diferenca > 0)
                        {
                            // Removes the excess from the entries in reverse of the query order.
                            // Entries no longer than the remaining excess are deleted, and the
                            // first longer one is shortened by what is left. For example, entries
                            // 30, 20, 40 with excess 50: 40 is deleted, leaving 10, then 20
                            // becomes 10 and the loop stops.
                            foreach (var item in tempos.AsEnumerable().Reverse())
                            {
                                if (item.Tempo <= diferenca)
                                {
                                    diferenca -= item.Tempo;
                                    new ExcluirTarefasTempos(_db).Excluir(item.Cod);
                                }
                                else
                                {
                                    item.Tempo -= diferenca;
                                    new GravarTarefasTempos(_db).Gravar(item, validaStatusTarefa: false, atualizaAnaliticoTarefa: false);
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        // A new task gets one entry covering the whole DevOps completed time,
                        // ending now. Nothing is written when Completed is null or zero.
                        if (tarefasAzureDevops?.Completed > 0)
                        {
                            tempoTarefaAzureEmMinutos = DateHelper.DateDiff(DateHelper.DateInterval.Minute, currentDate, currentDate.AddMinutes(-tarefasAzureDevops.Completed ?? 0));
                            dataHoraInicioTarefaAzure = currentDate.AddMinutes(tempoTarefaAzureEmMinutos);

                            // The entry points at the unsaved task through its navigation
                            // property, since the task has no code until SaveChanges.
                            tarefaTempoAzure = new TarefasTempos.Entidades.TarefasTempos
                            {
                                TAB_Tarefas = tabTarefas,
                                DataInicio = dataHoraInicioTarefaAzure.Date,
                                HoraInicio = FormatHelper.Hora(dataHoraInicioTarefaAzure),
                                DataFim = currentDate.Date,
                                HoraFim = FormatHelper.Hora(currentDate),
                                Tempo = tarefasAzureDevops.Completed ?? 0
                            };
                            new GravarTarefasTempos(_db).Gravar(tarefaTempoAzure, validaStatusTarefa: false, atualizaAnaliticoTarefa: false);
                        }
                    }
                    #endregion
                }
                
                #endregion

                // Saves the task, the DevOps row and the time-entry changes made through the
                // shared context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return tabTarefas;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrown as a new exception with the same message, keeping the original as inner
                // exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        /// <summary>
        /// Sets the status and records the session user and the current time as confirmation data;
        /// the observation is replaced only when not blank. Three columns are flagged modified
        /// explicitly. The observation is not flagged, so it is written only through change
        /// detection on a tracked entity. Throws on a null task.
        /// </summary>
        public TAB_Tarefas AlterarStatusTarefa(Repositorio.ModelERP.TAB_Tarefas tabTarefas, Repositorio.ModelERP.TAB_Tarefas.StatusTarefa statusTarefa, string observacao = "", Boolean persisteEntidade = true)
        {
            try
            {
                if (tabTarefas == null)
                    throw new RegraDeNegocioException("Tarefa não encontrada para atualizar status!");

                tabTarefas.CodStatusTarefa = statusTarefa;
                // The acting user's code comes from the context's SessionUser.
                tabTarefas.CodUsuarioConfirmacaoCancelamentoReagendamento = _db.SessionUser.Cod;
                tabTarefas.DataConfirmacaoCancelamentoReagendamento = DateTime.Now;
                if (!String.IsNullOrWhiteSpace(observacao))
                    tabTarefas.Observacao = observacao;

                _db.Entry(tabTarefas).Property(x => x.CodStatusTarefa).IsModified = true;
                _db.Entry(tabTarefas).Property(x => x.CodUsuarioConfirmacaoCancelamentoReagendamento).IsModified = true;
                _db.Entry(tabTarefas).Property(x => x.DataConfirmacaoCancelamentoReagendamento).IsModified = true;

                if (persisteEntidade)
                    _db.SaveChanges();

                return tabTarefas;
            }
            catch (RegraDeNegocioException)
            {
                // Plain rethrow keeps the original stack trace.
                throw;
            }
        }

        /// <summary>
        /// Refuses tasks already confirmed, rescheduled or cancelled. Any other status falls
        /// through to the switch's end, and the confirmation is saved at once.
        /// </summary>
        public void ConfirmarTarefa (int codTarefa) 
        {
            var entTarefa = _db.TAB_Tarefas.Find(codTarefa);

            if (entTarefa == null)
                throw new RegraDeNegocioException("Tarefa não encontrada!");

            switch (entTarefa?.CodStatusTarefa)
            {
                case TAB_Tarefas.StatusTarefa.Confirmada:
                    throw new RegraDeNegocioException("Não é possível confirmar uma tarefa já Confirmada!");
                case TAB_Tarefas.StatusTarefa.Reagendada:
                    throw new RegraDeNegocioException("Não é possível confirmar uma tarefa Reagendada!");
                case TAB_Tarefas.StatusTarefa.Cancelada:
                    throw new RegraDeNegocioException("Não é possível confirmar uma tarefa Cancelada!");
            }

            AlterarStatusTarefa(entTarefa, TAB_Tarefas.StatusTarefa.Confirmada);
        }

        /// <summary>
        /// Closes the current task as rescheduled and builds a new task with the new forecast. The
        /// new task carries over the codes, title, text and in-service flag. Both changes are saved
        /// by the single SaveChanges inside Gravar.
        /// </summary>
        public void ReagendarTarefa(int codTarefa, DateTime dataReagendamento, string observacao, string dataPrevisaoFim)
        {
            var entTarefa = _db.TAB_Tarefas.Find(codTarefa);

            if (entTarefa == null)
                throw new RegraDeNegocioException("Tarefa não encontrada!");

            entTarefa.Concluida = true;
            entTarefa.DataFechamento = DateTime.Now;

            // The save is deferred so the status change and the new task are committed together by
            // Gravar.
            AlterarStatusTarefa(entTarefa, TAB_Tarefas.StatusTarefa.Reagendada, observacao, persisteEntidade: false);

            Tarefa tarefa = new Tarefa();

            // Status, observation, estimate and closing fields are not copied, so the new task
            // starts without them.
            tarefa.CodAtividades = ConversorHelper.Int(entTarefa.CodAtividades);
            tarefa.CodAtividadesGrupos = ConversorHelper.Int(entTarefa.CodAtividadesGrupos);
            tarefa.CodContas = ConversorHelper.Int(entTarefa.CodContas);
            tarefa.CodTarefasTipos = ConversorHelper.Int(entTarefa.CodTarefasTipos);
            tarefa.CodUsuarios = ConversorHelper.Int(entTarefa.CodUsuarios);
            tarefa.CodUsuariosSolicitante = ConversorHelper.Int(entTarefa.CodUsuariosSolicitante);
            tarefa.Previsao = dataReagendamento;
            if (!String.IsNullOrWhiteSpace(dataPrevisaoFim))
                tarefa.PrevisaoFim = dataPrevisaoFim;
            if (entTarefa.Texto != null)
                tarefa.Texto = entTarefa.Texto;
            if (entTarefa.Titulo != null)
                tarefa.Titulo = entTarefa.Titulo;
            if (entTarefa.EmAtendimento != null)
                tarefa.EmAtendimento = ConversorHelper.Bool(entTarefa.EmAtendimento);

            Gravar(tarefa);
        }

        /// <summary>
        /// Closes the task as cancelled and saves immediately.
        /// </summary>
        public void CancelarTarefa (int codTarefa, string observacao)
        {
            var entTarefa = _db.TAB_Tarefas.Find(codTarefa);

            if (entTarefa == null)
                throw new RegraDeNegocioException("Tarefa não encontrada!");

            entTarefa.Concluida = true;
            entTarefa.DataFechamento = DateTime.Now;

            AlterarStatusTarefa(entTarefa, TAB_Tarefas.StatusTarefa.Cancelada, observacao, persisteEntidade: true);
        }
    }
}

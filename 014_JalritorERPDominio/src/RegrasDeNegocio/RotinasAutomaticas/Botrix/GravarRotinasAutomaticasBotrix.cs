/*
 * Saves the Botrix automatic-routine configuration, its data sets and each data set's expressions
 * through one Entity Framework context, which can be shared with the caller. Each save method
 * chooses update or insert from the model's Edit flag, copies the fields and runs Validar. It
 * calls SaveChanges only when persisteEntidade is true. After a persisted save of a data set or an
 * expression, a Hangfire job is created or updated per expression; a failure there does not undo
 * the save and is reported through MensagemAviso. GravarConjuntoDados calls
 * GravarConjuntoDadosExpressao without persisting, so a new data set and its expressions are
 * written by one SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades;
using Jalritor.Util;
using System.Data.Entity;
using System.Linq;
using System;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix {
    public class GravarRotinasAutomaticasBotrix {

        /// <summary>
        /// Context shared by all three save methods, so work left unsaved by one is written by a
        /// later SaveChanges on the same instance.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Holds warning text from the Hangfire steps. A save still returns its entity when this is
        /// set, so callers need to read it afterwards.
        /// </summary>
        public string MensagemAviso { get; private set; }

        /// <summary>
        /// Reuses a caller's context so these writes can join the caller's unit of work; otherwise
        /// opens its own.
        /// </summary>
        public GravarRotinasAutomaticasBotrix(DataBaseEntities db = null) {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns the tracked entity even when persisteEntidade is false; in that case nothing is
        /// written until a later SaveChanges on this context.
        /// </summary>
        public TAB_RotinasAutomaticasBotrix Gravar(MV_RotinasAutomaticasBotrix configuracaoBotrix, bool persisteEntidade) {
            TAB_RotinasAutomaticasBotrix rotinaBotrix = new TAB_RotinasAutomaticasBotrix();
            TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;
            try {
                if (configuracaoBotrix.Edit) {
                    tipoValidacao = TipoDeValidacao.Editar;
                    // Editing reloads the stored row by Cod, and a missing row aborts with a
                    // business error rather than turning into an insert.
                    rotinaBotrix = _db.TAB_RotinasAutomaticasBotrix.Find(configuracaoBotrix.Cod);
                    if (rotinaBotrix == null) throw new RegraDeNegocioException("Configuração da rotina automática do Botrix não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }
                rotinaBotrix.Token = configuracaoBotrix.Token;
                rotinaBotrix.NaoEnviarAvisoFalha = configuracaoBotrix.NaoEnviarAvisoFalha;
                rotinaBotrix.EnviarEmailFalha = configuracaoBotrix.EnviarEmailFalha;
                rotinaBotrix.EnviarMensagemFalha = configuracaoBotrix.EnviarMensagemFalha;
                rotinaBotrix.CodUsuariosMensagemFalha = configuracaoBotrix.CodUsuariosMensagemFalha;
                rotinaBotrix.EmailFalha = configuracaoBotrix.EmailFalha;
                // Validation runs after the fields are copied, so it checks the new values, and
                // before the entity is attached or added.
                rotinaBotrix.Validar(tipoValidacao, _db);

                if (configuracaoBotrix.Edit) {
                    // Setting Modified on the entity marks all of its properties for update.
                    _db.Entry(rotinaBotrix).State = EntityState.Modified;
                } else {
                    _db.TAB_RotinasAutomaticasBotrix.Add(rotinaBotrix);
                }

                if (persisteEntidade) _db.SaveChanges();

                return rotinaBotrix;
            } catch (RegraDeNegocioException regraDeNegocioException) {
                // Rethrows business errors with the same message and the original as inner
                // exception; other exception types pass through unchanged.
                throw new RegraDeNegocioException(regraDeNegocioException.Message, regraDeNegocioException);
            } 
        }

        /// <summary>
        /// Saves one data set under an existing configuration. On insert it also stages the data
        /// set's expressions and, once persisted, schedules a job for each one.
        /// </summary>
        public TAB_RotinasAutomaticasBotrixConjuntoDados GravarConjuntoDados(MV_RotinasAutomaticasBotrixConjuntoDados mvConjuntoDados, bool persisteEntidade) {
            try {
                // The parent configuration is checked by code with a query, on both insert and
                // edit.
                if (!_db.TAB_RotinasAutomaticasBotrix.Any(x => x.Cod == mvConjuntoDados.CodRotinasAutomaticasBotrix)) throw new RegraDeNegocioException("Configuração da rotina automática do Botrix não foi encontrada");

                TAB_RotinasAutomaticasBotrixConjuntoDados conjuntoDados = new TAB_RotinasAutomaticasBotrixConjuntoDados();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;

                if (mvConjuntoDados.Edit) {
                    tipoValidacao = TipoDeValidacao.Editar;
                    conjuntoDados = _db.TAB_RotinasAutomaticasBotrixConjuntoDados.Find(mvConjuntoDados.Cod);
                    if (conjuntoDados == null) throw new RegraDeNegocioException("Conjunto de dados da rotina automática do Botrix não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }

                conjuntoDados.CodRotinasAutomaticasBotrix = mvConjuntoDados.CodRotinasAutomaticasBotrix;
                conjuntoDados.Descricao = mvConjuntoDados.Descricao;
                conjuntoDados.ChaveConjuntoDados = mvConjuntoDados.ChaveConjuntoDados;
                conjuntoDados.SQLConsulta = mvConjuntoDados.SQLConsulta;
                conjuntoDados.DataIntegracao = mvConjuntoDados.DataIntegracao;
                conjuntoDados.Validar(tipoValidacao, _db);

                if (mvConjuntoDados.Edit) _db.Entry(conjuntoDados).State = EntityState.Modified;
                else _db.TAB_RotinasAutomaticasBotrixConjuntoDados.Add(conjuntoDados);

                // Expressions are taken from the model only on insert; on edit the list is ignored
                // and expressions are kept through GravarConjuntoDadosExpressao.
                if (!mvConjuntoDados.Edit && mvConjuntoDados.ConjuntoDadosExpressoes != null && mvConjuntoDados.ConjuntoDadosExpressoes.Count > 0) {
                    foreach (MV_RotinasAutomaticasBotrixConjuntoDadosExpressao mvConjuntoDadoExpressao in mvConjuntoDados.ConjuntoDadosExpressoes) {
                        // The new data set has no database code yet, so the expression is linked
                        // through the navigation property, which also makes
                        // GravarConjuntoDadosExpressao skip its existence query.
                        mvConjuntoDadoExpressao.TAB_RotinasAutomaticasBotrixConjuntoDados = conjuntoDados;
                        // Passing false keeps the expression unsaved and skips its own job
                        // scheduling, leaving both to this method.
                        TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao conjuntoDadosExpressao = GravarConjuntoDadosExpressao(mvConjuntoDadoExpressao, false);
                        _db.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Add(conjuntoDadosExpressao);
                    }
                }

                if (persisteEntidade) {
                    // Saving first gives the data set and its expressions their codes, which the
                    // job calls below need.
                    _db.SaveChanges();
                    if (!mvConjuntoDados.Edit) {
                        // Jobs are scheduled only for new data sets and only when the Hangfire
                        // user check passes; otherwise the save stands and a warning asking for an
                        // IIS restart is stored.
                        if (new UsuarioHangfire(_db).VerificaUsuarioExiste()) {
                            try {
                                // The try wraps the whole loop, so the first job failure stops
                                // scheduling for the remaining expressions, while the saved rows
                                // are kept.
                                foreach(TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao expressao in conjuntoDados.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao) {
                                    new Jobs(_db).CreateUpdateJobIntegracaoBotrix(expressao.Cod);
                                }
                            } catch (RegraDeNegocioException regraDeNegocioException) {
                                MensagemAviso = "Configuração do conjunto de dados do Botrix gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire. " + regraDeNegocioException.Message;
                            }
                        } else MensagemAviso = "Configuração do conjunto de dados do Botrix gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!";
                    }
                }

                return conjuntoDados;
            } catch (RegraDeNegocioException regraDeNegocioException) {
                throw new RegraDeNegocioException(regraDeNegocioException.Message, regraDeNegocioException);
            }
        }

        /// <summary>
        /// Saves one expression and, when persisted, reschedules that expression's Hangfire job.
        /// </summary>
        public TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao GravarConjuntoDadosExpressao(MV_RotinasAutomaticasBotrixConjuntoDadosExpressao mvConjuntoDadosExpressao, bool persisteEntidade) {
            try {
                // When no parent entity is supplied, the parent data set must exist by code.
                if (mvConjuntoDadosExpressao.TAB_RotinasAutomaticasBotrixConjuntoDados == null && !_db.TAB_RotinasAutomaticasBotrixConjuntoDados.Any(x => x.Cod == mvConjuntoDadosExpressao.CodRotinasAutomaticasBotrixConjuntoDados)) throw new RegraDeNegocioException("Conjunto de dados não foi encontrado.");

                TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao conjuntoDadosExpressao = new TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao();
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;
                // Stays empty on insert, so the crontab comparison below treats any non-empty new
                // schedule as changed.
                string expressaoCrontabAnterior = string.Empty;

                if (mvConjuntoDadosExpressao.Edit) {
                    tipoValidacao = TipoDeValidacao.Editar;
                    conjuntoDadosExpressao = _db.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Find(mvConjuntoDadosExpressao.Cod);
                    if (conjuntoDadosExpressao == null) throw new RegraDeNegocioException("Expressão do conjunto de dados não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    expressaoCrontabAnterior = conjuntoDadosExpressao.ExpressaoCrontab;
                }

                // A supplied parent entity takes precedence over the code, and the link is then
                // made through the navigation property.
                if (mvConjuntoDadosExpressao.TAB_RotinasAutomaticasBotrixConjuntoDados != null) conjuntoDadosExpressao.TAB_RotinasAutomaticasBotrixConjuntoDados = mvConjuntoDadosExpressao.TAB_RotinasAutomaticasBotrixConjuntoDados;
                else conjuntoDadosExpressao.CodRotinasAutomaticasBotrixConjuntoDados = mvConjuntoDadosExpressao.CodRotinasAutomaticasBotrixConjuntoDados;
                conjuntoDadosExpressao.ExpressaoCrontab = mvConjuntoDadosExpressao.ExpressaoCrontab;
                conjuntoDadosExpressao.ExpressaoExcluir = mvConjuntoDadosExpressao.ExpressaoExcluir;
                conjuntoDadosExpressao.FiltroSQLConsulta = mvConjuntoDadosExpressao.FiltroSQLConsulta;
                conjuntoDadosExpressao.Validar(tipoValidacao, _db);

                if (mvConjuntoDadosExpressao.Edit) _db.Entry(conjuntoDadosExpressao).State = EntityState.Modified;
                else _db.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao.Add(conjuntoDadosExpressao);

                if (persisteEntidade) {
                    _db.SaveChanges();

                    if (new UsuarioHangfire(_db).VerificaUsuarioExiste()) {
                        // When the schedule changed, for example an edit from one crontab to
                        // another, the old job is removed before it is recreated; an unchanged
                        // schedule goes straight to create or update. A business error from this
                        // removal is outside the inner try and reaches the caller.
                        if (!string.Equals(conjuntoDadosExpressao.ExpressaoCrontab, expressaoCrontabAnterior)) new Jobs(_db).RemoveJobIntegracaoBotrix(conjuntoDadosExpressao.Cod);
                        try {
                            // Failures here only set MensagemAviso; the expression is already
                            // saved and is still returned.
                            new Jobs(_db).CreateUpdateJobIntegracaoBotrix(conjuntoDadosExpressao.Cod);
                        } catch (RegraDeNegocioException regraDeNegocioException) {
                            MensagemAviso = "Configuração do conjunto de dados do Botrix gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire. " + regraDeNegocioException.Message;
                        }
                    } else MensagemAviso = "Configuração do conjunto de dados do Botrix gravado/atualizado com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!";
                }

                return conjuntoDadosExpressao;
            } catch (RegraDeNegocioException regraDeNegocioException) {
                throw new RegraDeNegocioException(regraDeNegocioException.Message, regraDeNegocioException);
            }
        }

    }
}

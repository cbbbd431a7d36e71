/*
 * Saves a message-sending automatic routine with its child rows and keeps its Hangfire job in
 * step. Gravar loads the row on edit or starts a new one, copies every form field, rebuilds the
 * nature-of-operation links through GravarNaturezasOperacoes, replaces the tag mappings,
 * validates, and marks the entity as added or modified. Only when persisteEntidade is true does it
 * save and then remove or recreate the scheduled job; callers passing false must save themselves
 * and get no job. The entity is returned in both cases.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.DeParaEnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens
{
    public class GravarRotinasAutomaticasEnvioMensagens
    {
        private DataBaseEntities _db;

        public GravarRotinasAutomaticasEnvioMensagens(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasEnvioMensagens Gravar(MV_RotinasAutomaticasEnvioMensagens mvRotinasAutomaticasEnvioMensagens, bool persisteEntidade)
        {
            var configuracaoEnvioMensagens = new TAB_RotinasAutomaticasEnvioMensagens();
            var naturezasOperacoes = new TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes();
            TipoDeValidacao tipoValidacao = TipoDeValidacao.Inserir;
            string expressaoLegada;

            try
            {
                // Stays empty on insert, so any non-empty cron expression differs from it and the
                // job step treats a new routine as rescheduled.
                expressaoLegada = string.Empty;
                if (mvRotinasAutomaticasEnvioMensagens.Edit)
                {
                    tipoValidacao = TipoDeValidacao.Atualizar;

                    // On edit, the tracked row replaces the blank entity created above.
                    // GravarNaturezasOperacoes later compares against this row's nature links.
                    configuracaoEnvioMensagens = _db.TAB_RotinasAutomaticasEnvioMensagens.Find(mvRotinasAutomaticasEnvioMensagens.Cod);

                    if (configuracaoEnvioMensagens == null)
                        throw new RegraDeNegocioException("Configuração de envio de mensagens não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    // Captures the stored cron expression before the fields are overwritten, so
                    // the job step can tell whether the schedule changed.
                    expressaoLegada = configuracaoEnvioMensagens.ExpressaoCrontab;
                }

                // Every field is copied as given, so an edit overwrites what was stored, including
                // with empty values.
                configuracaoEnvioMensagens.Descricao = mvRotinasAutomaticasEnvioMensagens.Descricao;
                configuracaoEnvioMensagens.ExpressaoCrontab = mvRotinasAutomaticasEnvioMensagens.ExpressaoCrontab;
                configuracaoEnvioMensagens.FormaEnvio = mvRotinasAutomaticasEnvioMensagens.FormaEnvio;
                configuracaoEnvioMensagens.TextoEnvio = mvRotinasAutomaticasEnvioMensagens.TextoEnvio;
                configuracaoEnvioMensagens.AssuntoEmail = mvRotinasAutomaticasEnvioMensagens.AssuntoEmail;
                configuracaoEnvioMensagens.CodTemplatesMensagens = mvRotinasAutomaticasEnvioMensagens.CodTemplatesMensagens;
                configuracaoEnvioMensagens.Dias = mvRotinasAutomaticasEnvioMensagens.Dias;
                configuracaoEnvioMensagens.DiaEnvio = mvRotinasAutomaticasEnvioMensagens.DiaEnvio;
                configuracaoEnvioMensagens.DiasAnalise = mvRotinasAutomaticasEnvioMensagens.DiasAnalise;
                configuracaoEnvioMensagens.TipoRotina = mvRotinasAutomaticasEnvioMensagens.TipoRotina;
                configuracaoEnvioMensagens.CodConfiguradorProvedores = mvRotinasAutomaticasEnvioMensagens.CodConfiguradorProvedores;
                configuracaoEnvioMensagens.NaoEnviarAvisoFalha = mvRotinasAutomaticasEnvioMensagens.NaoEnviarAvisoFalha;
                configuracaoEnvioMensagens.EnviarEmailFalha = mvRotinasAutomaticasEnvioMensagens.EnviarEmailFalha;
                configuracaoEnvioMensagens.EnviarMensagemFalha = mvRotinasAutomaticasEnvioMensagens.EnviarMensagemFalha;
                configuracaoEnvioMensagens.EmailFalha = mvRotinasAutomaticasEnvioMensagens.EmailFalha;
                configuracaoEnvioMensagens.CodUsuariosMensagemFalha = mvRotinasAutomaticasEnvioMensagens.CodUsuariosMensagemFalha;
                configuracaoEnvioMensagens.TelefoneMensagemFalha = mvRotinasAutomaticasEnvioMensagens.TelefoneMensagemFalha;
                configuracaoEnvioMensagens.DescricaoArquivo = mvRotinasAutomaticasEnvioMensagens.DescricaoArquivo;
                configuracaoEnvioMensagens.Arquivo = mvRotinasAutomaticasEnvioMensagens.Arquivo;

                // Must run after the row is loaded on edit, because the comparison works on that
                // row's current nature links.
                GravarNaturezasOperacoes(configuracaoEnvioMensagens, mvRotinasAutomaticasEnvioMensagens.CodNaturezasOperacoes);

                // Replaces the mapping collection with fresh entities mapped from the form. On
                // edit, the stored mappings are deleted separately below.
                configuracaoEnvioMensagens.TAB_RotinasAutomaticasEnvioMensagensDePara = mvRotinasAutomaticasEnvioMensagens.DePara
                                                                                        .Select(x => x.MapearEntidade())
                                                                                        .ToList();

                // Validation runs before any SaveChanges in this method, including the one inside
                // ExcluirRange, so a rejected routine writes nothing.
                configuracaoEnvioMensagens.Validar(tipoValidacao, _db);

                if (mvRotinasAutomaticasEnvioMensagens.Edit)
                {
                    // ExcluirRange deletes the stored mappings by routine code on this same
                    // context and calls SaveChanges when it finds any. Changes tracked so far are
                    // therefore written at that point, even when persisteEntidade is false.
                    new ExcluirDePara(_db).ExcluirRange(configuracaoEnvioMensagens.Cod);
                    _db.Entry(configuracaoEnvioMensagens).State = EntityState.Modified;
                }
                else
                {
                    _db.TAB_RotinasAutomaticasEnvioMensagens.Add(configuracaoEnvioMensagens);
                }

                // With false, the entity is only staged in the context and the Hangfire job is
                // left untouched.
                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                    {
                        // For example, a stored '0 8 * * *' edited to '0 9 * * *' removes the old
                        // job first. An unchanged expression skips removal, and the job is only
                        // created or updated.
                        if (!string.Equals(configuracaoEnvioMensagens.ExpressaoCrontab, expressaoLegada))
                            new Jobs(_db).RemoveJobRotinaEnvioMensagens(configuracaoEnvioMensagens);

                        try
                        {
                            new Jobs(_db).CreateUpdateJobRotinaEnvioMensagens(configuracaoEnvioMensagens.Cod);
                        }
                        catch (RegraDeNegocioException ex)
                        {
                            // The routine is already saved at this point, so a job failure becomes
                            // a warning that keeps the Hangfire message.
                            throw new RegraDeNegocioException("Configuração da rotina de envio de mensagens gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire. " + ex.Message).asWarning();
                        }
                    }
                    else
                        throw new RegraDeNegocioException("Configuração de envio de mensagens gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                }

                return configuracaoEnvioMensagens;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and the caught exception as inner. This also
                // applies to the warnings thrown inside the try.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Compares the routine's current nature links with the requested codes. For example,
        /// stored {1, 2, 3} and requested {2, 4} give remove {1, 3} and add {4}, while 2 is left
        /// alone. Nothing is saved here; removals and additions stay pending in the context.
        /// </summary>
        private void GravarNaturezasOperacoes(TAB_RotinasAutomaticasEnvioMensagens envioMensagens, List<int> codNaturezasOperacoes)
        {
            var naturezasRemover = new List<int>();
            var naturezasAdicionar = new List<int>();
            TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes naturezaOperacao = null;

            if (envioMensagens.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes != null)
            {
                var codNaturezasGravados = envioMensagens.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes.Select(x => x.CodNaturezasOperacoes).ToList();

                naturezasRemover = codNaturezasGravados.Except(codNaturezasOperacoes).ToList();

                // Except also drops repeated codes, so {4, 4} adds 4 once. In the null branch
                // below, repeats are kept.
                naturezasAdicionar = codNaturezasOperacoes.Except(codNaturezasGravados).ToList();
            }
            else
            {
                // A null collection means there are no stored links to compare, so every requested
                // code is added.
                naturezasAdicionar = codNaturezasOperacoes;
            }

            if (naturezasRemover.Count > 0)
            {
                var envioNaturezaRemover = envioMensagens.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes.Where(x => x.CodRotinasAutomaticasEnvioMensagens == envioMensagens.Cod &&  naturezasRemover.Contains(x.CodNaturezasOperacoes)).ToList();

                _db.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes.RemoveRange(envioNaturezaRemover);
            }

            foreach (var codNatureza in naturezasAdicionar)
            {
                naturezaOperacao = new TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes();
                // If no nature has that code, FirstOrDefault returns null and the link is added
                // without a nature.
                naturezaOperacao.TAB_NaturezaOperacao = _db.TAB_NaturezaOperacao.Where(x => x.Cod == codNatureza).FirstOrDefault();
                // Linking through the navigation property lets the link pick up the routine's key
                // when a new routine is saved.
                naturezaOperacao.TAB_RotinasAutomaticasEnvioMensagens = envioMensagens;

                _db.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes.Add(naturezaOperacao);
            }
        }
    }
}

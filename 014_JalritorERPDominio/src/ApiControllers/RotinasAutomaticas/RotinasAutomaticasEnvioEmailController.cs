/*
 * Exposes a POST endpoint that sends a queued batch of emails for an automatic routine. Post
 * checks the request, creates the shared _db context, loads the queued configuration by code and
 * deserializes its JSON into a list of emails. RealizarEnvioEmail sends those emails in order and
 * marks each one as sent. If the mail server reports a sending limit, the unsent part of the batch
 * is saved again for the next hour. Any other business error raises a failure notice and removes
 * the queued entry. For financial alerts, sent emails that ask for it get a collection-history
 * record for each of their titles.
 */
using Evvavex.Util;
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.Util.UI.Email;
using Email = Jalritor.ERP.Dominio.RegrasDeNegocio.Email.Email;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public class RotinasAutomaticasEnvioEmailController : ApiController
    {
        /// <summary>
        /// Created in Post before either helper runs; RealizarEnvioEmail and
        /// TratarFalhaExecucaoRotinaAutomatica both depend on it.
        /// </summary>
        private DataBaseEntities _db;

        [HttpPost]
        [Route("RotinasAutomaticas/EnvioEmail")]
        public IHttpActionResult Post([FromBody] Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades.MV_EnvioEmail mvEnvioEmail)
        {
            try
            {
                // Validation runs before the context exists, so a rejected request goes straight
                // to the catch blocks and no database work happens.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                _db = new DataBaseEntities(true);

                TAB_RotinasAutomaticasEnvioEmail configuracaoEnvioEmail = new PesquisarRotinasAutomaticasEnvioEmail(_db).Pesquisar(mvEnvioEmail.CodRotinasAutomaticasEnvioEmail);
                // Each deserialized item carries an Enviado flag, which RealizarEnvioEmail uses to
                // split sent emails from unsent ones.
                List<MV_DadosJsonEmail> emails = JsonHelper.DeserializeObject<List<MV_DadosJsonEmail>>(configuracaoEnvioEmail.JsonEmail);

                // The configuration's own Cod is passed so the helper can remove or re-save this
                // same queued entry.
                RealizarEnvioEmail(emails, configuracaoEnvioEmail.Tipo, configuracaoEnvioEmail.Cod, configuracaoEnvioEmail.CodigoControle.Int());

                return Ok();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors get the same 500 response as other errors; most such errors
                // raised while sending are already caught inside RealizarEnvioEmail.
                return InternalServerError(ex);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        private void RealizarEnvioEmail(List<MV_DadosJsonEmail> emails, TipoRotinasAutomaticasEnvioEmail tipoRotinasAutomaticasEnvioEmail, int codConfiguracaoEnvioEmail, int codigoControleEnvioEmail = 0)
        {
            // Holds the client of the email in progress, so an error message can name the client
            // whose email failed.
            string dscCliente = string.Empty;
            try
            {
                foreach (MV_DadosJsonEmail dadosEmail in emails)
                {
                    dscCliente = dadosEmail.DescricaoCliente;
                    Email envioEmail = new Email(_db, dadosEmail.Origem, dadosEmail.CodEmpresas, null, false);
                    envioEmail.EnviarEmail(dadosEmail.AssuntoEmail, new DestinatarioEmail(dadosEmail.EmailDestinatario), string.Empty, dadosEmail.TextoEmail, dadosEmail.Anexos);
                    // Set only after EnviarEmail returns, so the email that throws stays unsent
                    // and is part of any resend batch.
                    dadosEmail.Enviado = true;
                }
                // Reached only when every email in the list was sent.
                new ExcluirRotinasAutomaticasEnvioEmail(_db).Excluir(codConfiguracaoEnvioEmail);
            }
            catch (RegraDeNegocioException ex)
            {
                // The rate limit is recognised only by the wording of the exception message.
                if (VerificaEmailExcedeuLimiteEnvio(ex.Message))
                {
                    GravarRotinasAutomaticasEnvioEmail gravarEnvioEmail = new GravarRotinasAutomaticasEnvioEmail(_db);
                    MV_EnvioEmail emailReenvio = new MV_EnvioEmail();
                    emailReenvio.Cod = codConfiguracaoEnvioEmail;
                    // Contains the email that failed plus every email after it.
                    emailReenvio.JsonEmail = emails.Where(x => !x.Enviado).ToList();
                    emailReenvio.Tipo = tipoRotinasAutomaticasEnvioEmail;
                    emailReenvio.CodigoControle = codigoControleEnvioEmail;

                    DateTime dtAtual = DateTime.Now;
                    dtAtual = dtAtual.AddHours(1);

                    // Schedules the resend for one minute past the next hour, e.g. at 14:35 the
                    // time becomes 15:35 and the slot is "15:01"; at 23:20 the slot is "00:01".
                    emailReenvio.HorarioEnvio = dtAtual.Hour.ToString("00") + ":01";
                    emailReenvio.Edit = codConfiguracaoEnvioEmail > 0 ? true : false;
                    gravarEnvioEmail.Gravar(emailReenvio, true);
                }
                else
                {
                    string erroEnvioEmail = ex.Message + ". Cliente: " + dscCliente;
                    // Adds a hint to check the registered addresses when the server rejects the
                    // recipient's domain.
                    if (ex.Message.Contains("Recipient address rejected: Domain not found")) erroEnvioEmail += ". Verifique os e-mails cadastrados.";
                    TratarFalhaExecucaoRotinaAutomatica(erroEnvioEmail, codigoControleEnvioEmail, tipoRotinasAutomaticasEnvioEmail);
                    // The entry is removed even after a failure, so this batch is not retried
                    // automatically.
                    new ExcluirRotinasAutomaticasEnvioEmail(_db).Excluir(codConfiguracaoEnvioEmail);
                }
            }
            finally
            {
                // Runs after success and after either catch branch, so history is written for the
                // emails that went out before a failure.
                if (tipoRotinasAutomaticasEnvioEmail == TipoRotinasAutomaticasEnvioEmail.AlertaFinanceiro)
                {
                    // A null GravarHistoricoCobrancaTitulo counts as false, so those emails get no
                    // history.
                    var emailsEnviados = emails.Where(x => x.Enviado && x.AlertaFinanceiroTitulos.GravarHistoricoCobrancaTitulo.GetValueOrDefault()).Select(x => x).ToList();

                    foreach (var emailEnviado in emailsEnviados)
                    {
                        string textoTitulosCobranca = string.Format("Rotinas Automáticas - Envio de Alerta Financeiro Efetuado pela Rotina {0}.", emailEnviado.AlertaFinanceiroTitulos.DescricaoConfiguracaoAlertaFinanceiro);

                        var codFinanceiroTitulos = emailEnviado.AlertaFinanceiroTitulos.CodFinanceiroTitulos;
                        foreach (var codigoFinanceiroTitulos in codFinanceiroTitulos)
                        {
                            // One collection record per title code, all with the same text naming
                            // the alert configuration.
                            new GravarTitulosCobranca(_db).Gravar(new MV_TitulosCobranca() { Texto = textoTitulosCobranca, CodFinanceiroTitulos = codigoFinanceiroTitulos,
                                Data = ConversorHelper.Date(), CodUsuariosCriacao = _db.SessionUser.Cod, Editar = false }, false);
                        }

                        // Saves once per email, and only if that email had at least one title.
                        if (codFinanceiroTitulos.Count > 0)
                            _db.SaveChanges();
                    }
                }
            }
        }

        /// <summary>
        /// Only financial-alert failures produce a notice. A failed failure-notice email returns
        /// early, so it does not trigger another notice. Other types leave mvAvisoFalha null and
        /// nothing happens.
        /// </summary>
        private void TratarFalhaExecucaoRotinaAutomatica(string erroEnvioEmail, int codigoControleEnvioEmail, TipoRotinasAutomaticasEnvioEmail tipoRotinasAutomaticasEnvioEmail)
        {
            TAB_RotinasAutomaticasAlertaFinanceiro alertaFinanceiro;
            MV_AvisoFalha mvAvisoFalha = null;
            switch (tipoRotinasAutomaticasEnvioEmail)
            {
                case TipoRotinasAutomaticasEnvioEmail.AlertaFinanceiro:
                    alertaFinanceiro = new PesquisarRotinasAutomaticasAlertaFinanceiro(_db).Pesquisar(codigoControleEnvioEmail);

                    mvAvisoFalha = new MV_AvisoFalha();
                    mvAvisoFalha.AssuntoAvisoFalha = "Aviso de falha no envio do alerta financeiro";
                    // The error text goes through TextoHelper.Substring with start 0 and length
                    // 1000 before it is stored.
                    mvAvisoFalha.ErroFalhaExecucaoRotinasAutomaticas = TextoHelper.Substring(erroEnvioEmail, 0, 1000);
                    mvAvisoFalha.NaoEnviarAvisoFalha = alertaFinanceiro.NaoEnviarAvisoFalha;
                    mvAvisoFalha.EnviarMensagemFalha = alertaFinanceiro.EnviarMensagemFalha;
                    mvAvisoFalha.EnviarEmailFalha = alertaFinanceiro.EnviarEmailFalha;
                    mvAvisoFalha.CodUsuariosMensagemFalha = alertaFinanceiro.CodUsuariosMensagemFalha.Int();
                    mvAvisoFalha.EmailFalha = alertaFinanceiro.EmailFalha;
                    // Takes the alert's first company code; with no companies, FirstOrDefault
                    // gives the default value and the code becomes 0.
                    mvAvisoFalha.CodEmpresa = Convert.ToInt32(alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Select(x => x.CodEmpresas).FirstOrDefault());
                    mvAvisoFalha.RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.AlertaFinanceiro;
                    break;
                case TipoRotinasAutomaticasEnvioEmail.AvisoFalhaExecucaoRotinaAutomatica:
                    return;
            }

            if (mvAvisoFalha != null)
                new TratarFalhaRotinasAutomaticas(_db).TratarFalha(mvAvisoFalha);
        }

        private bool VerificaEmailExcedeuLimiteEnvio(string erro)
        {
            // Lowercasing and trimming make the phrases below match regardless of case or
            // surrounding spaces.
            if (!string.IsNullOrEmpty(erro))
                erro = erro.ToLower().Trim();

            if (erro.Contains("insufficient system storage")
                || erro.Contains("you are sending too many mails")
                || erro.Contains("too many mails")
                || erro.Contains("too many emails"))
                return true;
            else
                return false;
        }
    }
}

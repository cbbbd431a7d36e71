/*
 * Exposes a POST endpoint that runs one report-sending routine. After validating the request it
 * loads the routine record, renders its report into bytes in the generator's default format and
 * emails it as an attachment to each listed recipient. On any failure while sending, a
 * MV_AvisoFalha notice is raised through TratarFalhaRotinasAutomaticas and the error is rethrown
 * so the endpoint answers with a 500. Unlike the card-reconciliation routine, no execution date is
 * stored.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.Util.UI.Email;
using Email = Jalritor.ERP.Dominio.RegrasDeNegocio.Email.Email;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public class RotinasAutomaticasEnvioRelatoriosController : ApiController
    {
        /// <summary>
        /// Set in Post before RealizarEnvioRelatorios runs; both helper methods rely on it.
        /// </summary>
        private DataBaseEntities _db;

        [HttpPost]
        [Route("RotinasAutomaticas/EnvioRelatorios")]
        public IHttpActionResult Post([FromBody] int codRotinasAutomaticasEnvioRelatorios)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                _db = new DataBaseEntities(true);

                // Errors from sending have already been reported as notices before they reach the
                // catches below, which return a 500.
                RealizarEnvioRelatorios(codRotinasAutomaticasEnvioRelatorios);

                return Ok();

            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                return InternalServerError(e);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        private void RealizarEnvioRelatorios(int codRotinasAutomaticasEnvioRelatorios)
        {
            TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios = _db.TAB_RotinasAutomaticasEnvioRelatorios.Find(codRotinasAutomaticasEnvioRelatorios);
            try
            {
                // The generator is reached through the routine's file and version records to get
                // its default format and its title, which becomes the attachment name.
                var tabGeradorRelatorios = _db.TAB_GeradorRelatorios.Where(ger => ger.Cod == tabRotinasAutomaticasEnvioRelatorios.TAB_GeradorRelatoriosArquivos.TAB_GeradorRelatoriosVersoes.CodGeradorRelatorios).FirstOrDefault();
                byte[] bytes = new GeradorRelatorios(_db).GerarBytes(tabRotinasAutomaticasEnvioRelatorios, tabGeradorRelatorios.FormatoPadrao.GetValueOrDefault());
                List<AnexoEmail> anexos = new List<AnexoEmail>() { new AnexoEmail(bytes, tabGeradorRelatorios.Titulo) };
                // Destinatarios is semicolon-separated; each address gets its own email with the
                // same attachment list, so a failure midway leaves earlier recipients already
                // sent.
                String[] destinatarios = tabRotinasAutomaticasEnvioRelatorios.Destinatarios.Split(';');
                foreach (var emailDestino in destinatarios)
                    new Email(_db, Email.OrigemConfiguracao.EmailPadrao).EnviarEmail(tabRotinasAutomaticasEnvioRelatorios.TituloEmail, new DestinatarioEmail(emailDestino), String.Empty, tabRotinasAutomaticasEnvioRelatorios.TextoEmail, string.Empty, anexos);

            }
            catch (Exception procException)
            {
                // The notice is raised first, then a new exception carrying only the message is
                // thrown so Post reports the failure.
                TratarFalhaEnvio(tabRotinasAutomaticasEnvioRelatorios, procException.Message);
                throw new Exception(procException.Message);
            }
        }

        /// <summary>
        /// Builds a notice such as "Timeout - Rotina Envio de Relatorios Vendas" from the error and
        /// the description, copying the routine's notification settings; any error while notifying
        /// is rethrown with just its message.
        /// </summary>
        private void TratarFalhaEnvio(TAB_RotinasAutomaticasEnvioRelatorios tabRotinasAutomaticasEnvioRelatorios, String erro)
        {
            try
            {
                MV_AvisoFalha avisoFalha = new MV_AvisoFalha()
                {
                    AssuntoAvisoFalha = "Aviso de falha ao executar rotina de Envio de Relatorios",
                    RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.EnvioDeRelatorios,
                    ErroFalhaExecucaoRotinasAutomaticas = String.Format("{0} - Rotina Envio de Relatorios {1}", erro, tabRotinasAutomaticasEnvioRelatorios.Descricao),
                    NaoEnviarAvisoFalha = tabRotinasAutomaticasEnvioRelatorios.NaoEnviarAvisoFalha,
                    EnviarMensagemFalha = tabRotinasAutomaticasEnvioRelatorios.EnviarMensagemFalha,
                    EnviarEmailFalha = tabRotinasAutomaticasEnvioRelatorios.EnviarEmailFalha,
                    CodUsuariosMensagemFalha = tabRotinasAutomaticasEnvioRelatorios.CodUsuariosMensagemFalha.Int(),
                    EmailFalha = tabRotinasAutomaticasEnvioRelatorios.EmailFalha
                };
                new TratarFalhaRotinasAutomaticas(_db).TratarFalha(avisoFalha);
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }
    }
}

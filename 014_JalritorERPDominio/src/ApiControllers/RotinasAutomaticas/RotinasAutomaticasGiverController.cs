/*
 * Sends invoices to the Giver sales API on request. Post validates the call, opens a context and
 * hands off to RealizarEnvioNotas, which loads the Giver configuration for the posted code,
 * gathers notes through RetornaNotas and posts them in batches of up to 100 with the
 * configuration's tokens. After each batch, notes flagged IntegradaGiver are marked as integrated
 * in the database. Outcomes of the sending step are written as IntegracaoGiver log entries instead
 * of being returned, so Post answers 200 even when a batch fails.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Http;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Giver;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using Jalritor.Integracoes.Giver.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Nota = Jalritor.Integracoes.Giver.Entidades.Nota;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public partial class RotinasAutomaticasGiverController : ApiController
    {
        private DataBaseEntities _db;

        [HttpPost]
        [Route("RotinasAutomaticas/Giver")]
        public IHttpActionResult Post([FromBody] MV_Giver mvGiver)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                _db = new DataBaseEntities(true);
                RealizarEnvioNotas(mvGiver);
                return Ok();
            }
            catch (RegraDeNegocioException exception)
            {
                return InternalServerError(exception);
            }
            catch (Exception exception)
            {
                return InternalServerError(exception);
            }
        }

        private void RealizarEnvioNotas(MV_Giver mvGiver)
        {
            const int QTD_MAXIMA_NOTAS_POR_REQUISICAO = 100;
            var configuracao = new PesquisarRotinasAutomaticasGiver(_db).Pesquisar(mvGiver.Cod);
            // An unknown code ends the routine silently, with no log entry.
            if (configuracao != null)
            {
                var notasParaIntegracao = RetornaNotas(configuracao);
                if (notasParaIntegracao.Count > 0)
                {
                    try
                    {
                        var api = new Vendas(new Configuracao {AccessToken = configuracao.AccessToken, CPFToken = configuracao.CPFToken, OAuthToken = configuracao.OAuthToken});
                        var gravarNota = new GravarNota(_db);
                        // Example: 250 notes give qtd 0, 100 and 200, sending batches of 100, 100
                        // and 50.
                        for (var qtd = 0; qtd < notasParaIntegracao.Count; qtd += QTD_MAXIMA_NOTAS_POR_REQUISICAO)
                        {
                            var listaNotas = notasParaIntegracao.Skip(qtd).Take(QTD_MAXIMA_NOTAS_POR_REQUISICAO).ToList();
                            api.AdicionarVendas(listaNotas);
                            // Only notes whose IntegradaGiver is true after the API call are
                            // marked; if a later batch throws, earlier batches stay marked and the
                            // remaining notes are not sent.
                            gravarNota.AtualizaNotasIntegracaoGiver(listaNotas.Where(x => x.IntegradaGiver).Select(x => x.Cod).ToList(), true);
                        }

                        // Success is logged once, only after every batch has gone through.
                        GravarLog("Integração realizada com êxito");
                    }
                    catch (RegraDeNegocioException exception)
                    {
                        // Both handlers log the same text; GravarLog cuts it to fit the log
                        // description.
                        GravarLog("Envio não realizado. Motivo: " + exception.Message);
                    }
                    catch (Exception exception)
                    {
                        GravarLog("Envio não realizado. Motivo: " + exception.Message);
                    }
                }
                else
                {
                    GravarLog("Rotina automática executada, porém nenhuma nota encontrada para integrar com Giver.");
                }
            }
        }

        /// <summary>
        /// Writes an IntegracaoGiver log entry stamped with the current time, cutting the
        /// description with TextoHelper.Substring(descricao, 0, 1000) and passing persisteEntidade
        /// (true by default) on to Gravar.
        /// </summary>
        private void GravarLog(string descricao, bool persisteEntidade = true)
        {
            var mvRotinasAutomaticasLog = new MV_RotinasAutomaticasLog
            {
                Rotina = RotinaRotinasAutomaticas.IntegracaoGiver,
                Data = DateTime.Now,
                Descricao = TextoHelper.Substring(descricao, 0, 1000)
            };
            new GravarRotinasAutomaticasLog(_db).Gravar(mvRotinasAutomaticasLog, persisteEntidade);
        }
    }
}

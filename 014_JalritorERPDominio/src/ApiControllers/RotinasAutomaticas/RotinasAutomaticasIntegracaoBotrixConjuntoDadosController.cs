/*
 * Exposes a POST endpoint that validates the request as an automatic-routine call and then runs
 * the Botrix data-set expression integration for the posted key. This controller opens no database
 * context; the work happens inside Integracao, and any exception that escapes becomes a 500
 * response.
 */
using System;
using System.Web.Http;
using Jalritor.ERP.Dominio.Integracoes.Botrix;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public class RotinasAutomaticasIntegracaoBotrixConjuntoDadosController : ApiController
    {
        [HttpPost]
        [Route("RotinasAutomaticas/IntegracaoBotrixConjuntoDados")]
        public IHttpActionResult Post([FromBody] int codBotrixConjuntoDadosExpressao)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                new Integracao().IntegrarConjuntoDadosExpressao(codBotrixConjuntoDadosExpressao);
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
    }
}

/*
 * Reads the POSTed body as an XML string, checks the request as a Sigi integration call, and
 * passes the XML to the Sigi integration's service-order import, returning 400 for business-rule
 * errors and 500 otherwise.
 */
using System;
using System.Net.Http;
using System.Web.Http;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Sigi
{
    [RoutePrefix("api")]
    public class ImportacaoXMLController : ApiController
    {
        [Route("sigiimportacaoxml")]
        public IHttpActionResult Post(HttpRequestMessage httpRequestMessage)
        {
            // This runs before the try, so any exception it throws bypasses both catch blocks
            // below.
            new ValidaRequisicaoApi().Validar(Request, TipoAPI.Integracao_Sigi);
            try
            {
                var xml = httpRequestMessage.Content.ReadAsStringAsync().Result;
                new Integracoes.Sigi.Integracao().asNaoGerarErro().asGravarXMLSeErro().IntegrarOrdemServico(xml);
                return Ok();
            }
            catch (RegraDeNegocioException e)
            {
                // The client receives only the exception message, not the full exception.
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }
    }
}

/*
 * Two webhook endpoints that start a service-order import. Each validates the request for the
 * integration API type, loads the stored configuration, builds an Integracao from the configured
 * login and password, and calls IntegrarOrdemServico. A business-rule exception becomes a 400
 * carrying its message, and any other exception becomes a 500. Validation runs before the try
 * block, so errors it raises are not mapped by these handlers.
 */
using Jalritor.ERP.Dominio.Integracoes.Auryn;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Auryn
{

    [RoutePrefix("api")]
    public class ImportacaoAurynController : ApiController
    {
        [Route("aurynimportacao")]
        public IHttpActionResult Post(HttpRequestMessage httpRequestMessage)
        {
            var validacao = new ValidaRequisicaoApi();
            // Validates the controller's Request, not the httpRequestMessage parameter.
            validacao.Validar(Request,TipoAPI.Integracao_Auryn);

            try
            {
                ConsultarConfiguracoes consultarConfiguracoes = new ConsultarConfiguracoes(null);
                var configuracoes = consultarConfiguracoes.RetornaConfiguracao();
                Integracao integracao = new Integracao(configuracoes.LoginAuryn, configuracoes.SenhaAuryn);
                // Passes 0 rather than a specific order id.
                integracao.IntegrarOrdemServico(0);

                return Ok();
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        [HttpPost]
        [Route("aurynimportacaoordemservico")]
        public IHttpActionResult Post([FromBody]notificacaoAuryn notificacao)
        {
            // The notification carries its token in the body, so it is copied into a Bearer
            // Authorization header where the same validator used by the other endpoint can read
            // it.
            var cabecalhoValidamessage = new AuthenticationHeaderValue("Bearer", notificacao.token.ToString());
            this.Request.Headers.Authorization = cabecalhoValidamessage;

            var validacao = new ValidaRequisicaoApi();
            validacao.Validar(Request, TipoAPI.Integracao_Auryn);

            try
            {
                ConsultarConfiguracoes consultarConfiguracoes = new ConsultarConfiguracoes(null);
                var configuracoes = consultarConfiguracoes.RetornaConfiguracao();
                Integracao integracao = new Integracao(configuracoes.LoginAuryn, configuracoes.SenhaAuryn);
                integracao.IntegrarOrdemServico(notificacao.idOrdem);

                return Ok();
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
    }
}

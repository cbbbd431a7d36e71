/*
 * Answers GET api/APIsDisponiveisPortalCliente with the Key of each entry the enum helper returns
 * for ServicosDisponiveis, once the request passes portal-client validation.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    [RoutePrefix("api")]
    public class APIsDisponiveisPortalClienteController : ApiController
    {
        [HttpGet, Route("APIsDisponiveisPortalCliente")]
        public IHttpActionResult GetAPIsDisponiveis_V1()
        {
            // Validation runs outside the try, so anything it throws never becomes the 400 or 500
            // responses below.
            new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.PortalCliente);

            try
            {
                var servicosDisponiveis = EnumHelper.RetornaListaDoEnumeradoValores<ServicosDisponiveis>();

                var codigoDisponiveis = servicosDisponiveis.Select(serv => serv.Key).ToList();

                return Ok(codigoDisponiveis);
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures become a 400 carrying the exception message; any other
                // exception becomes a 500.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
    }
}

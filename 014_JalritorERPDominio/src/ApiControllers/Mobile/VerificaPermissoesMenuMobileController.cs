/*
 * Answers a mobile GET at api/VerificaPermissoesMenuMobile with the result of the menu access
 * check for the given codigoMenu, after validating the request as a mobile call. Business-rule
 * failures map to 400 and others to 500, after being reported through ApplicationError.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using System;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class VerificaPermissoesMenuMobileController : ApiController
    {
        [HttpGet]
        [Route("VerificaPermissoesMenuMobile")]
        public IHttpActionResult Get([FromUri] int codigoMenu)
        {
            // Declared before the try so both catch blocks can pass it to error reporting; it is
            // still null if validation threw first.
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();
                Menu menu = new Menu(null);
                
                return Ok(menu.VerificaAcesso(codigoMenu));
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                var appError = new Aplicacao.ApplicationError();
                appError.EnviarErroPortal(db, ex.Message, ex.StackTrace);
                return BadRequest(Entidades.ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                var appError = new Aplicacao.ApplicationError();
                appError.EnviarErroPortal(db, ex.Message, ex.StackTrace);
                return InternalServerError(ex);
            }
        }
    }
}

/*
 * Serves a GET endpoint that returns the Cod and Descricao of every row in TAB_TelefonesTipos to
 * mobile clients after validating the request. Errors are not reported to the portal, and a
 * business-rule failure returns only the exception message with 400 rather than the ErrosAPI body.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class TelefoneTipoMobileController : ApiController
    {
        #region TelefoneTipos
        [HttpGet]
        [Route("TelefoneTiposMobile")]
        public IHttpActionResult Get_TelefoneTipos()
        {
            // Left unassigned at declaration, since neither catch block reads it.
            DataBaseEntities ctx;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                ctx = new DataBaseEntities();

                var telefonesTipos = ctx.TAB_TelefonesTipos.Select(x => new TelefoneTipo()
                {
                    Cod = x.Cod,
                    Descricao = x.Descricao
                });

                return Ok(telefonesTipos.AsNoTracking().ToList());

            }
            catch (RegraDeNegocioException RegraEx)
            {
                return BadRequest(RegraEx.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
        #endregion
    }
}

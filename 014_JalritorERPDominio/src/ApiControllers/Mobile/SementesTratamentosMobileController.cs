/*
 * Lists every seed treatment as code and description pairs for mobile clients at
 * api/SementesTratamentosMobile, after the mobile request check. Business-rule failures give a 400
 * and other errors a 500, and both are reported through ApplicationError first.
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
    public class SementesTratamentosMobileController : ApiController
    {
        // GET: api/SementesTratamentosMobile
        [HttpGet]
        [Route("SementesTratamentosMobile")]
        public IHttpActionResult GetEmbalagens()
        {
            DataBaseEntities db = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                // No filter or ordering is applied, so the list holds every table row in the order
                // the database returns them; an empty table yields an empty list, not an error.
                var retorno = db
                    .TAB_SementesTratamentos
                    .Select(tratamento => new SementesTratamento() { Cod = tratamento.Cod, Descricao = tratamento.Descricao });

                return Ok(retorno.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException e)
            {
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ERP);

                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ERP);

                return InternalServerError(e);
            }
        }
    }
}

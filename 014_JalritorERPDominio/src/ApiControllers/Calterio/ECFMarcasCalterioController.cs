/*
 * Returns, as a JSON list, the ECF brand rows that ConsultarMarcas loads with an empty first
 * argument and descending sort. The request is validated before the try block, so a validation
 * failure is not handled by the catches here. A RegraDeNegocioException becomes a 400 carrying its
 * message, and any other exception becomes a 500.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Marcas;
using System;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Marcas.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class ECFMarcasCalterioController : ApiController
    {
        [HttpGet, Route("Calterio/ECFMarcas")]
        public IHttpActionResult GetECFMarcasCalterio_V1()
        {

            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var context = new DataBaseEntities();
                IQueryable<MV_ECFMarca> listaDados = new ConsultarMarcas(context).CarregarDados("", SortDirection.Descending);

                // ToList runs the query inside the try, so database errors end up as a 500.
                return Ok(listaDados.ToList());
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

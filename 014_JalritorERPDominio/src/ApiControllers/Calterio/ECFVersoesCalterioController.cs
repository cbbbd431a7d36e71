/*
 * Returns, as a JSON list, the ECF version rows that ConsultarVersoes loads with an empty first
 * argument and descending sort. The request is validated before the try block, so a validation
 * failure is not handled by the catches here. A RegraDeNegocioException becomes a 400 carrying its
 * message, and any other exception becomes a 500.
 */
using System;
using System.Linq;
using System.Web.Http;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Versoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECF.Versoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class ECFVersoesCalterioController : ApiController
    {
        [HttpGet, Route("Calterio/ECFVersoes")]
        public IHttpActionResult GetECFVersoesCalterio_V1()
        {

           new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var context = new DataBaseEntities();
                IQueryable<MV_ECFVersoes> listaDados = new ConsultarVersoes(context).CarregarDados("", SortDirection.Descending);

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

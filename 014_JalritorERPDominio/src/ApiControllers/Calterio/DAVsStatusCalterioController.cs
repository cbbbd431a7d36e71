/*
 * Lists DAV statuses over HTTP GET. tipoDAV picks the source table, and that table's rows are
 * projected into Status with Cod as Codigo and Descricao as Nome. Validation, the 400 for
 * business-rule errors and the 500 for other errors follow the same pattern as the PDV settings
 * endpoint.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [System.Web.Http.RoutePrefix("api")]
    public class DAVsStatusCalterioController : ApiController
    {
        [HttpGet]
        [System.Web.Http.Route("Calterio/DAVsStatus")]
        public IHttpActionResult GetDAVsStatusCalterio_V1([FromUri]TipoDAV tipoDAV)
        {
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                DataBaseEntities db = new DataBaseEntities();
                // Typed as IQueryable so that both branches share the single ToList below, which
                // is where the query runs.
                IQueryable<Status> status;

                // Only OrdemServico reads order-service statuses, while Orcamento and any other
                // bound value fall through to the pre-sale configurator table.
                if (tipoDAV == TipoDAV.OrdemServico)
                {
                    status = db.TAB_OrdensServicosNewStatus.Select(st => new Status
                    {
                        Codigo = st.Cod,
                        Nome = st.Descricao,
                    });
                }
                else
                {
                    status = db.TAB_PreVendaConfiguradorStatus.Select(st => new Status
                    {
                        Codigo = st.Cod,
                        Nome = st.Descricao,
                    });
                }

                return Ok(status.ToList());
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

        public class Status
        {
            public int Codigo { get; set; }
            public string Nome { get; set; }
        }

        /// <summary>
        /// The explicit values 1 and 2 set the numeric form clients can send for tipoDAV.
        /// </summary>
        public enum TipoDAV
        {
            OrdemServico = 1,
            Orcamento = 2
        }
    }
}

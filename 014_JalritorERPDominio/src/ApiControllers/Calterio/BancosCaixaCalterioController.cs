/*
 * Serves GET api/Calterio/BancosCaixa, which returns every row of the banks table as Codigo and
 * Descricao pairs. A BusinessRule exception becomes 400 with its message and any other exception
 * becomes 500.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class BancosCaixaCalterioController : ApiController
    {
        [HttpGet]
        [Route("Calterio/BancosCaixa")]
        public IHttpActionResult GetBancosCaixaCalterio_V1()
        {
            // Validation runs before the try, so an exception it throws skips both handlers below.
            new ValidaRequisicaoApi().Validar(this.Request);
            try
            {
                using (DataBaseEntities dbe = new DataBaseEntities())
                {
                    // ToList runs the query while the context is still open; an unexecuted query
                    // would only be enumerated during serialization, after disposal.
                    var bancos = dbe.TAB_Bancos
                        .Select(ban => new
                        {
                            Codigo = ban.Cod,
                            Descricao = ban.Descricao,
                        })
                        .ToList()
                        ;
                    return Ok(bancos);
                }
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }
    }
}

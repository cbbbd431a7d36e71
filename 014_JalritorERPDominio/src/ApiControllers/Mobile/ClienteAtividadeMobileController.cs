/*
 * Serves every client activity record to the mobile app as code and description pairs after the
 * request is validated; failures are logged to the error portal, then returned as 400 for business
 * rules or 500 otherwise.
 */
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    /// <summary>Controller para atividade de cliente no aplicativo de mobile</summary>
    [RoutePrefix("api")]
    public class ClienteAtividadeMobileController : ApiController
    {
        /// <summary>Retorna atividades de  cliente</summary>
        /// <returns> Lista de atividades de cliente</returns>

        [HttpGet]
        [Route("ClienteAtividadeMobile")]
        public IHttpActionResult GetClienteAtividade()
        {
            // Kept outside the try so the catch blocks can hand it to the error report; it is null
            // if validation fails first.
            DataBaseEntities dbEntities = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                dbEntities = new DataBaseEntities();

                // The projection runs in the database and nothing is filtered, so every row is
                // returned.
                var result = from c in dbEntities.TAB_ClientesAtividades
                             select new ClienteAtividade()
                             { Cod = c.Cod, Descricao = c.Descricao };

                // ToList executes the query inside the try, so database errors reach the catch
                // blocks below.
                return Ok(result.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dbEntities, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.ERP_JALRITOR_API);

                // Business-rule errors are shaped by ErrosAPI.MontaRetorno before being sent as a
                // 400.
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dbEntities, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.ERP_JALRITOR_API);

                return InternalServerError(ex);
            }
        }
    }
}

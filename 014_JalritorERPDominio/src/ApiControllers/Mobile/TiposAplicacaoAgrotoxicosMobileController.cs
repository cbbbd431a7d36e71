/*
 * Serves every pesticide application type to the mobile app as code and description pairs after
 * validating the request. No filter or sync date is applied. Failures are reported to the error
 * portal, then answered as 400 for business rules or 500 for anything else.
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
    /// <summary>Controller para tipos aplicação de agrotóxicos no aplicativo de mobile</summary>
    [RoutePrefix("api")]
    public class TiposAplicacaoAgrotoxicosMobileController: ApiController
    {
        /// <summary>Retorna tipos de aplicação de agrotóxicos</summary>
        /// <returns> Lista de tipos aplicação de agrotóxicos</returns>        
        [HttpGet]
        [Route("TiposAplicacaoAgrotoxicosMobile")]
        public IHttpActionResult GetTiposAplicacaoAgrotoxicos()
        {
            // Declared before the try so the error report in either catch can use it; it is null
            // if validation throws first.
            DataBaseEntities dbEntities = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                dbEntities = new DataBaseEntities();

                // The projection runs in the database and returns all rows of the table.
                var result = from c in dbEntities.agrotoxico_TAB_TiposAplicacaoAgrotoxicos
                             select new TipoAplicacaoAgrotoxico()
                             { Cod = c.Cod, Descricao = c.Descricao };

                // Materialising here keeps database failures inside the try so they reach the
                // catch blocks.
                return Ok(result.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dbEntities, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.ERP_JALRITOR_API);

                // Business-rule errors are formatted by ErrosAPI.MontaRetorno for the 400 body.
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

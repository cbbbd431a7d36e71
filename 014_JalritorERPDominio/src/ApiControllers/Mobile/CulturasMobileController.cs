/*
 * Returns every row of TAB_Culturas to mobile clients, projected into Cultura objects. The request
 * is checked as a mobile API call before any database context exists, and the query is then built
 * and run in one step. Business-rule failures become a 400 carrying the ErrosAPI result, and
 * anything else becomes a 500. Both are first sent to ApplicationError with the context, which is
 * still null when validation is what threw.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    using Jalritor.ERP.Dominio.Aplicacao;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
    using System;
    using System.Data.Entity;
    using System.Linq;
    using System.Web.Http;
    using Util.UI.Mensagens.Exception;

    [RoutePrefix("api")]
    public class CulturasMobileController : ApiController
    {
        /// <summary>
        /// With the class prefix, this action answers GET api/CulturasMobile.
        /// </summary>
        [HttpGet]
        [Route("CulturasMobile")]
        public IHttpActionResult Get_Culturas()
        {
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(base.Request, TipoAPI.Mobile);
                
                db = new DataBaseEntities();

                var dados = db.TAB_Culturas.Select(cul => new Cultura()
                {
                    Cod = cul.Cod,
                    Descricao = cul.Descricao ,
                    CodCulturaTipo = cul.CodCulturasTipos ?? 0
                });
                return Ok(dados.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            { 
                new Jalritor.ERP.Dominio.Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.AppPortalMobile);  //Envia captura web....
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new Jalritor.ERP.Dominio.Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.AppPortalMobile);  //Envia captura web....
                return InternalServerError(ex);
            }
        }

    }//fim classe
}//fim namespace

/*
 * Exposes GET api/UsuariosMobile, which returns every row of TAB_Usuarios as Usuario objects with
 * code, description, company and employee code. The request is validated as a mobile call before a
 * context is opened. Business-rule exceptions become 400 responses and any other exception becomes
 * a 500, both after being reported to the portal.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.Util.AppPortal;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;
using System.Web.Http.Results;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class UsuariosMobileController : ApiController
    {
        [HttpGet, Route("UsuariosMobile")]
        public IHttpActionResult Get()
        {
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();
                int idUsuarioLogado = db.UsuarioAtivo.Cod;

                #region Retorno
                // No filter is applied, so every user row is returned. Null company or employee
                // codes are sent as 0.
                var query = db.TAB_Usuarios.Select(u => new Usuario
                {
                    Cod = u.Cod,
                    Descricao = u.Descricao,
                    CodEmpresa = u.CodEmpresas ?? 0,
                    CodFuncionario = u.CodFuncionarios ?? 0

                });

                // The query executes here, inside the try, so database errors reach the catch
                // blocks.
                return Ok(query.AsNoTracking().ToList());
                #endregion
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException exc)
            {
                // The 400 body is built from the exception by ErrosAPI.MontaRetorno.
                new ApplicationError().EnviarErroPortal(db, exc.Message, exc.StackTrace, Aplicativo.WebApiMobile);
                return BadRequest(ErrosAPI.MontaRetorno(exc));
            }
            catch (System.Exception exc)
            {
                // db is still null here if validation or context creation threw.
                new ApplicationError().EnviarErroPortal(db, exc.Message, exc.StackTrace, Aplicativo.WebApiMobile);
                return InternalServerError(exc);
            }
        }
    }
}

/*
 * Serves a GET endpoint that returns each row of TAB_RegrasPromocoesEmpresas, pairing a
 * CodEmpresas value with a CodRegrasPromocoes value, to mobile clients. It follows the same
 * sequence as the other mobile GET endpoints here: validate the request, create the context,
 * project and materialize with ToList, and report failures through EnviarErroPortal before
 * answering 400 or 500.
 */
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class RegrasPromocoesEmpresaMobileController : ApiController
    {
        [HttpGet]
        [Route("RegrasPromocoesEmpresaMobile")]
        public IHttpActionResult Get_RegrasPromocoesEmpresa()
        {
            DataBaseEntities ctx = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                ctx = new DataBaseEntities();

                // Both Cod columns are read with ?? 0, so a row whose CodEmpresas is null comes
                // back with CodEmpresas = 0, and clients cannot tell a null from a stored 0.
                var regraPromocaoEmpresa = ctx.TAB_RegrasPromocoesEmpresas.Select(regraEmp => new RegraPromocaoEmpresa()
                {
                    Cod = regraEmp.Cod,
                    CodEmpresas = regraEmp.CodEmpresas ?? 0,
                    CodRegrasPromocoes = regraEmp.CodRegrasPromocoes ?? 0
                });

                return Ok(regraPromocaoEmpresa.AsNoTracking().ToList());

            }
            catch (RegraDeNegocioException RegraEx)
            {
                new ApplicationError().EnviarErroPortal(ctx, RegraEx.Message, RegraEx.StackTrace, Aplicativo.GestaoEmpresarialMobile);

                return BadRequest(ErrosAPI.MontaRetorno(RegraEx));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(ctx, ex.Message, ex.StackTrace, Aplicativo.GestaoEmpresarialMobile);

                return InternalServerError(ex);
            }
        }
    }
}

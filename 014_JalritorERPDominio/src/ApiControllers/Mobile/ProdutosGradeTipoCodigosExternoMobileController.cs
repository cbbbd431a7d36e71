/*
 * Serves a GET endpoint that lists every row of TAB_ProdutosGradeTipoCodigosExterno for mobile
 * clients, keeping only Cod, CodProdutosGradeTipo and CodigoExterno. Validation runs before the
 * DataBaseEntities context is created, and the projected query is executed by ToList, so an empty
 * table yields an empty list with 200. Business-rule exceptions become 400 and other exceptions
 * become 500, both after being reported through EnviarErroPortal.
 */
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    /// <summary>
    /// API para identificar a listagem de codigos externos do produtos grade
    /// </summary>
    [RoutePrefix("api")]
    public class ProdutosGradeTipoCodigosExternoMobileController : ApiController
    {
        /// <summary>
        /// Url: api/ProdutosGradeTipoCodigosExternoMobile
        /// </summary>
        /// <returns>Retorna lista de codigos externos do produtos gradepor Cod e CodProdutosGradeTipo</returns>
        [HttpGet]
        [Route("ProdutosGradeTipoCodigosExternoMobile")]
        public IHttpActionResult Get()
        {
            // Kept outside the try so the catch blocks can hand it to EnviarErroPortal; it is null
            // there if Validar threw.
            DataBaseEntities ctx = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                ctx = new DataBaseEntities();

                // No filter is applied, so the result holds one item per table row with the three
                // columns copied as they are.
                var produtoGradeTipoCodigosExterno = ctx.TAB_ProdutosGradeTipoCodigosExterno.Select(p => new ProdutosGradeTipoCodigosExterno()
                {
                    Cod = p.Cod,
                    CodProdutosGradeTipo = p.CodProdutosGradeTipo,
                    CodigoExterno = p.CodigoExterno
                });

                return Ok(produtoGradeTipoCodigosExterno.AsNoTracking().ToList());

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

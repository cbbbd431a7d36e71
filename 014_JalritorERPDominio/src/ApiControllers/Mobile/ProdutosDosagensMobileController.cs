/*
 * Serves a GET endpoint at api/ProdutosDosagensMobile that validates the call as a mobile request,
 * then returns every product dosage row as a flat DTO. Errors are sent to the portal error log,
 * then become a 400 for business-rule exceptions or a 500 for anything else.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class ProdutosDosagensMobileController : ApiController
    {
        [HttpGet]
        [Route("ProdutosDosagensMobile")]
        public IHttpActionResult GetProdutosDosagens()
        {
            // Declared before the try so both catch blocks can pass it on; it is still null if
            // validation throws.
            DataBaseEntities dataBaseEntities = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                dataBaseEntities = new DataBaseEntities();

                // Null foreign keys become 0, so a row with no culture yields CodCulturas 0.
                var lista = dataBaseEntities.TAB_ProdutosDosagens.Select(p => new ProdutoDosagem()
                {
                    Cod = p.Cod,
                    CodProdutos = p.CodProdutos ?? 0,
                    CodCulturas = p.CodCulturas ?? 0,
                    CodTiposAplicacaoAgrotoxicos = p.CodTiposAplicacaoAgrotoxicos ?? 0
                });

                // The query is deferred until ToList, which runs it inside the try so database
                // errors reach the catch blocks.
                return Ok(lista.ToList());
            }
            catch (RegraDeNegocioException e)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dataBaseEntities, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.WebFullApi_Principal);
                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dataBaseEntities, e.Message, e.StackTrace, Util.AppPortal.Aplicativo.WebFullApi_Principal);
                return InternalServerError(e);
            }
        }
    }
}

/*
 * Serves the component items of one product kit to mobile clients, each with its price for one
 * price type. Kit rows are inner-joined to their price rows, filtered by the parent product and
 * the price type from the query string, and projected to DTOs. An empty result counts as a
 * business-rule failure, so the client gets a 400 with an explanatory message instead of an empty
 * list.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class ProdutosKitMobileController : ApiController
    {
        // GET: api/ProdutosKitMobile
        [HttpGet]
        [Route("ProdutosKitMobile")]
        public IHttpActionResult GetProdutosKit([FromUri] int codProdutosPai, [FromUri] int codProdutosPrecosTipos)
        {
            DataBaseEntities db = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                // Because the join is inner, a kit item with no price row for the requested price
                // type is left out entirely. This statement only composes the query; nothing is
                // sent to the database yet.
                var retorno = db
                    .TAB_ProdutosKit
                    .Join(db.TAB_ProdutosKitPrecos, prodKit => prodKit.Cod, prodKitPreco => prodKitPreco.CodProdutosKit, (prodKit, prodKitPreco) => new { prodKit, prodKitPreco })
                    .Where(prodKitSel => prodKitSel.prodKit.CodProdutosPai == codProdutosPai && prodKitSel.prodKitPreco.CodProdutosPrecosTipos == codProdutosPrecosTipos)
                    .Select(prodKitSel => new ProdutosKit()
                    {
                        CodProdutosPai = prodKitSel.prodKit.CodProdutosPai,
                        CodProdutos = prodKitSel.prodKit.CodProdutos,
                        Quantidade = prodKitSel.prodKit.Quantidade,
                        CodProdutosPrecosTipos = prodKitSel.prodKitPreco.CodProdutosPrecosTipos,
                        Preco = prodKitSel.prodKitPreco.Preco
                    });

                // Any() sends its own query before ToList sends the full one. For example, kit 10
                // whose items are priced only under type 1, requested with type 2, matches nothing
                // and is rejected here, ending as a 400.
                if (!retorno.Any())
                    throw new RegraDeNegocioException(String.Format("O kit [{0}] não pôde ser adicionado, uma vez que os itens que o compõem não foram informados em seu cadastro", codProdutosPai));

                return Ok(retorno.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException e)
            {
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ERP);

                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ERP);

                return InternalServerError(e);
            }
        }
    }
}

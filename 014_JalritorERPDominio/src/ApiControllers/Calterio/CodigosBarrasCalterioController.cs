/*
 * Returns every product's barcodes as JSON rows of barcode, product code and a one-letter type,
 * for a GET on api/Calterio/CodigosBarras. The request is validated first, then products are
 * queried together with their barcodes and product group. Business-rule exceptions become 400
 * responses and any other exception becomes 500.
 */
using System;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class CodigosBarrasCalterioController : ApiController
    {
		#region Calterio
		
		[HttpGet]
        [Route("Calterio/CodigosBarras")]
        public IHttpActionResult GetCodigosBarrasCalterio_V1()
        {
			// Validation runs before the try block, so anything it throws is not turned into a 400
			// or 500 by the handlers below.
			new ValidaRequisicaoApi().Validar(Request);
			
			try
            {
                var db = new DataBaseEntities();
                // Barcodes are left-joined, so a product with two barcodes gives two rows and one
                // with none gives one row. The group is an inner join, so a product without a
                // matching group is dropped.
                var produtos = (from prod in db.TAB_Produtos
                    from bar in db.TAB_ProdutosCodigoBarra.Where(x =>
                        x.CodProdutos == (int?) prod.Cod).DefaultIfEmpty()
                    join grup in db.TAB_ProdutosGrupos on prod.CodProdutosGrupos equals grup.Cod
                    select new
                    {
                        // With no barcode row or an empty barcode, the product code stands in,
                        // e.g. product 125 yields Codigo_Barras "125".
                        Codigo_Barras = string.IsNullOrEmpty(bar.CodigoBarra)
                            ? prod.Cod.ToString()
                            : bar.CodigoBarra,
                        Item_Codigo = prod.Cod,
                        Tipo = grup.Familia == "09" || grup.Familia == "S" ? "S" : "P"
                    }).ToList();
                return Ok(produtos);
            }
            catch (RegraDeNegocioException exception)
            {
                return BadRequest(exception.Message);
            }
            catch (Exception exception)
            {
                return InternalServerError(exception);
            }
		}
		#endregion
    }
}

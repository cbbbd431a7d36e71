/*
 * Returns barcode records of the product and product-grade types to mobile clients, optionally
 * limited to those changed since a synchronization date. The parameterless action delegates to the
 * dated one with the minimum date, which turns off the filter and yields the full list. The query
 * is composed lazily and only runs when it is materialized at the end. Errors are reported to the
 * portal and mapped to 400 for business-rule exceptions and 500 otherwise.
 */
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class ProdutosCodigoBarrasMobileController : ApiController
    {
        [HttpGet]
        [Route("ProdutosCodigoBarrasMobile")]
        public IHttpActionResult Get_V2()
        {
            // DateTime.MinValue sent as text fails the greater-than check in the dated action, so
            // no date filter is applied.
            DateTime dataUltimaSincronizacao = DateTime.MinValue;
            return GetProdutosCodigoBarras(dataUltimaSincronizacao.ToString());
        }

        [HttpGet]
        [Route("ProdutosCodigoBarrasMobile")]
        public IHttpActionResult GetProdutosCodigoBarras([FromUri] string dataUltimaSincronizacao)
        {
            DataBaseEntities entidades = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                entidades = new DataBaseEntities();
                // Nullable columns are flattened here, with a missing product or grade code
                // becoming 0.
                var produtosCodigoBarrasAPI = entidades.TAB_ProdutosCodigoBarra.Where(p => p.Tipo == CodigoBarra.Tipos.Produto || p.Tipo == CodigoBarra.Tipos.ProdutoGradeTipo).Select
                          (p => new ProdutoCodigoBarra()
                          {
                              Cod = p.Cod,
                              CodigoBarra = p.CodigoBarra,
                              CodProduto = p.CodProdutos ?? 0,
                              DataUltimaAlteracao = p.DataUltimaAlteracao,
                              Tipo = p.Tipo ?? -1,
                              CodProdutosGradeTipo = p.CodProdutosGradeTipo ?? 0,
                          });

                var ultimaSincronizacao = Evvavex.Util.ConversorHelper.DateNull(dataUltimaSincronizacao);
                // A null or minimum date leaves the query unfiltered. Otherwise only records
                // changed at or after that moment are kept, so a record stamped exactly at the
                // last sync is sent again.
                if (ultimaSincronizacao != null && ultimaSincronizacao > DateTime.MinValue)
                {
                    produtosCodigoBarrasAPI = produtosCodigoBarrasAPI.Where(p => p.DataUltimaAlteracao >= ultimaSincronizacao);
                }

                return Ok(produtosCodigoBarrasAPI.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                new ApplicationError().EnviarErroPortal(entidades, ex.Message, ex.StackTrace, Aplicativo.PortalDeVendasAPI);
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new ApplicationError().EnviarErroPortal(entidades, ex.Message, ex.StackTrace, Aplicativo.PortalDeVendasAPI);
                return InternalServerError(ex);
            }
        }
    }
}

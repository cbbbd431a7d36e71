/*
 * Handles GET api/RegrasPromocoesMobile. It first validates the request as a mobile API call, then
 * reads every promotion rule row and projects each into a RegraPromocao with defaults for null
 * columns, returning the list with 200. Business-rule exceptions are reported through
 * ApplicationError and answered with 400 and a body built by ErrosAPI.MontaRetorno; any other
 * exception is reported the same way and answered with 500.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.Aplicacao;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class RegrasPromocoesMobileController : ApiController
    {
        [HttpGet]
        [Route("RegrasPromocoesMobile")]
        public IHttpActionResult Get_RegrasPromocoes()
        {
            // Declared outside the try and left null so both catch blocks can pass it; if
            // validation throws, the error report receives null.
            DataBaseEntities _entities = null;
            try
            {
                new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.Mobile);

                _entities = new DataBaseEntities();

                // Deferred query with no filter, so rows whose Ativo is false are returned too.
                // Nulls become 0, false or DateTime.MinValue, a null DataUltimaAlteracao becomes
                // the current time, and PrazoMaximo is passed through unchanged.
                var resultado =
                    from regra in _entities.TAB_RegrasPromocoes
                    select (new RegraPromocao()
                    {
                        Cod = regra.Cod,
                        CodProdutos = regra.CodProdutos ?? 0,
                        CodProdutosGrupos = regra.CodProdutosGrupos ?? 0,
                        CodProdutosMarcas = regra.CodProdutosMarcas ?? 0,
                        CodProdutosPrecosTipos = regra.CodProdutosPrecosTipos ?? 0,
                        DataInicial = regra.DataInicial ?? DateTime.MinValue,
                        DataFinal = regra.DataFinal ?? DateTime.MinValue,
                        QuantidadeMinima = regra.QuantidadeMinima ?? 0,
                        PrazoMaximo = regra.PrazoMaximo,
                        PercentualDescontoUnitario = regra.PercentualDescontoUnitario ?? 0,
                        DataUltimaAlteracao = regra.DataUltimaAlteracao ?? DateTime.Now,
                        Ativo = regra.Ativo ?? false,
                        ValorDescontoUnitario = regra.ValorDescontoUnitario ?? 0,
                        QuantidadeItensPromocionais = regra.QuantidadeItensPromocionais ?? 0,
                        ConsiderarRegraPorProduto = regra.ConsiderarRegraPorProduto ?? false
                    });

                // ToList runs the query here, inside the try, so database failures reach the catch
                // blocks.
                return Ok(resultado.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException exception)
            {
                new ApplicationError().EnviarErroPortal(_entities, exception.Message, exception.StackTrace, Aplicativo.CardapioEscolarAPP);
                return BadRequest(ErrosAPI.MontaRetorno(exception));
            }
            catch (Exception exception)
            {
                new ApplicationError().EnviarErroPortal(_entities, exception.Message, exception.StackTrace, Aplicativo.CardapioEscolarAPP);
                return InternalServerError(exception);
            }
        }
    }
}

/*
 * Returns product grid definitions to the mobile app, either all of them or only those changed
 * since a given sync date. The parameterless action delegates to the parameterized one, passing
 * DateTime.MinValue as text so that no date filter is applied. The parameterized action validates
 * the request, projects the grid table in the database and optionally narrows it by last-change
 * date. Errors are logged to the portal and returned as 400 for business rules or 500 otherwise.
 */
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    /// <summary>Controller que retorna as grade de produtos para o aplicativo mobile</summary>
    [RoutePrefix("api")]
    public class ProdutosGradeMobileController : ApiController
    {
        /// <summary>Retorna todas as grades de produtos do empresa</summary>
        /// <returns>Lista das grades</returns>
        [HttpGet]
        [Route("ProdutosGradeMobile")]
        public IHttpActionResult GetProdutosGrade()
        {
            // Passed as a string because the other overload parses its argument; if it parses
            // back, it is not greater than MinValue, so the full list is returned.
            DateTime dataMinima = DateTime.MinValue;
            return GetProdutosGrade(dataMinima.ToString());
        }

        /// <summary>Retorna todas as grades de produtos do empresa</summary>
        /// <param name="dataUltimaSincronizacao">Data última sincronização</param>
        /// <returns>Lista das grades de produtos</returns>
        [HttpGet]
        [Route("ProdutosGradeMobile")]
        public IHttpActionResult GetProdutosGrade([FromUri]string dataUltimaSincronizacao)
        {
            DataBaseEntities dbEntities = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                dbEntities = new DataBaseEntities();

                // The projection is composed in the database query, and the date filter below is
                // applied to the projected DataUltimaAlteracao.
                var result = from p in dbEntities.TAB_ProdutosGrade
                             select new ProdutoGrade
                             {
                                 Cod = p.Cod,
                                 Descricao = p.Descricao,
                                 DescricaoColuna = p.DescricaoColuna,
                                 DescricaoLinha = p.DescricaoLinha,
                                 DataUltimaAlteracao = p.DataUltimaAlteracao
                             };


                // A null or MinValue result means a full download. Any later date keeps rows
                // changed on or after it, so with a last sync at 10:00 a row altered at exactly
                // 10:00 is sent again.
                var ultimaSincronizacao = ConversorHelper.DateNull(dataUltimaSincronizacao);
                if (ultimaSincronizacao != null && ultimaSincronizacao > DateTime.MinValue)
                    result = result.Where(p => p.DataUltimaAlteracao >= ultimaSincronizacao);

                // Executing here keeps database errors inside the try so they are logged and
                // mapped to a response.
                return Ok(result.AsNoTracking().ToList());
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dbEntities, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.ERP_JALRITOR_API);

                // Business-rule errors are shaped by ErrosAPI.MontaRetorno before the 400
                // response.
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

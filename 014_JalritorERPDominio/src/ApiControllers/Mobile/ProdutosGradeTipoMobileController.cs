/*
 * Returns the grid type entries, meaning the row and column cells of each product grid, to the
 * mobile app, either all of them or only those changed since a sync date. The parameterless action
 * calls the parameterized one with DateTime.MinValue as text, which leaves the result unfiltered.
 * The parameterized action validates the request, projects the table in the database, optionally
 * filters it by last-change date and returns the list. Errors are logged to the portal and
 * answered with 400 for business rules or 500 otherwise.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data.Entity;
using System;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    /// <summary>Controller que retorna as formas grade tipo para o aplicativo mobile</summary>
    [RoutePrefix("api")]
    public class ProdutosGradeTipoMobileController : ApiController
    {
        /// <summary>Retorna toda as grades tipo do empresa</summary>
        /// <returns>Lista das grades tipo</returns>
        [HttpGet]
        [Route("ProdutosGradeTipoMobile")]

        public IHttpActionResult GetProdutosGradeTipo()
        {
            // Sent as text because the overload parses it; a value at MinValue does not pass the
            // filter threshold, so every entry is returned.
            DateTime dataMinima = DateTime.MinValue;
            return GetProdutosGradeTipo(dataMinima.ToString());
        }


        /// <summary>Retorna toda as grades tipo do empresa</summary>
        /// <param name="dataUltimaSincronizacao">Data última sincronização</param>
        /// <returns>Lista das grades tipo</returns>
        [HttpGet]
        [Route("ProdutosGradeTipoMobile")]

        public IHttpActionResult GetProdutosGradeTipo([FromUri] string dataUltimaSincronizacao)
        {
            DataBaseEntities dbEntities = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                dbEntities = new DataBaseEntities();

                var result = from p in dbEntities.TAB_ProdutosGradeTipo
                             select new ProdutoGradeTipo
                             {
                                 // Null grid code and null row or column order become 0, so the
                                 // client receives 0 in place of null for those three fields.
                                 Cod = p.Cod,
                                 CodProdutosGrade = p.CodProdutosGrade ?? 0,
                                 Linha = p.Linha,
                                 Coluna = p.Coluna,
                                 OrdemColuna = p.OrdemColuna??0,
                                 OrdemLinha = p.OrdemLinha??0,
                                 DataUltimaAlteracao = p.DataUltimaAlteracao
                             };


                // A null or MinValue date downloads everything. A later date keeps entries changed
                // on or after it, so an entry altered exactly at the last sync time is sent again.
                var ultimaSincronizacao = ConversorHelper.DateNull(dataUltimaSincronizacao);
                if (ultimaSincronizacao != null && ultimaSincronizacao > DateTime.MinValue)
                    result = result.Where(p => p.DataUltimaAlteracao >= ultimaSincronizacao);

                // ToList runs the query inside the try so database errors are logged and answered
                // with a 500.
                return Ok(result.AsNoTracking().ToList());
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                new Aplicacao.ApplicationError().EnviarErroPortal(dbEntities, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.ERP_JALRITOR_API);

                // Business-rule errors go through ErrosAPI.MontaRetorno to build the 400 body.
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

/*
 * Returns every row of TAB_EspeciesSementes to mobile clients as EspecieSemente objects, with
 * their maximum area fields and scientific name. Like the other mobile endpoints, it validates the
 * request before opening the context and runs the query at once. Business-rule failures become 400
 * responses and other failures become 500 responses, each after being reported through
 * ApplicationError.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    using Jalritor.ERP.Dominio.Aplicacao;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
    using System;
    using System.Data.Entity;
    using System.Linq;
    using System.Web.Http;
    using Util.UI.Mensagens.Exception;

    public class EspeciesSementeMobileController : ApiController
    {
        /// <summary>
        /// No route or verb attribute is set here, so the Get prefix of the method name is what
        /// makes Web API treat this action as an HTTP GET.
        /// </summary>
        public IHttpActionResult Get_EspeciesSementes()
        {
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(base.Request, TipoAPI.Mobile);
                
                db = new DataBaseEntities();

                var dados = db.TAB_EspeciesSementes.Select(es => new EspecieSemente()
                {
                    Cod = es.Cod,
                    AreaMaximaBasica = es.AreaMaximaBasica,
                    AreaMaximaC1 = es.AreaMaximaC1,
                    AreaMaximaC2 = es.AreaMaximaC2,
                    AreaMaximaS1S2 = es.AreaMaximaS1S2,
                    Descricao = es.Descricao,
                    NomeCientifico = es.NomeCientifico
                });
                return Ok(dados.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                // db is null here when Validar threw, because the context is created only after
                // validation.
                new Jalritor.ERP.Dominio.Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.AppPortalMobile);  //Envia captura web....
                return BadRequest(ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                new Jalritor.ERP.Dominio.Aplicacao.ApplicationError().EnviarErroPortal(db, ex.Message, ex.StackTrace, Util.AppPortal.Aplicativo.AppPortalMobile);  //Envia captura web....
                return InternalServerError(ex);
            }
        }
    }//fim classe
}//fim namespace

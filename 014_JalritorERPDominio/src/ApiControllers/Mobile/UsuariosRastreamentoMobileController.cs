/*
 * Serves mobile GPS tracking points for the user the data context reports as active. GET returns
 * that user's latitude, longitude and date readings from a recent window of days, and POST stores
 * a batch of readings under the same user. Each action validates the request as a mobile call
 * before opening a new data context in the shared db field. Business-rule exceptions become 400
 * responses and other exceptions become 500, each reported through ApplicationError first.
 */
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Transactions;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public class UsuariosRastreamentoMobileController : ApiController
    {
        /// <summary>
        /// Assigned only after validation succeeds, so a validation failure reaches error reporting
        /// before this action has set db.
        /// </summary>
        DataBaseEntities db; 
        
        // GET: api/UsuariosRastreamentoMobile
        public IHttpActionResult GetUsuarioRastreamento([FromUri] int diasPermanencia)
        {
            try
            {
               new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
               db = new DataBaseEntities();
                // The cutoff is now minus the given days: with diasPermanencia = 7, only rows from
                // the last seven days remain, and 0 keeps only rows dated at or after now.
                var data = DateTime.Now.AddDays(-diasPermanencia);

                var query = db.TAB_UsuariosRastreamento.Where(ur => ur.CodUsuarios == db.UsuarioAtivo.Cod && ur.Data >= data).Select(ur => new { ur.Latitude, ur.Longitude, ur.Data });

                var retorno = query.AsNoTracking().ToList();

                return Ok(retorno);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                var appError = new Aplicacao.ApplicationError();
                appError.EnviarErroPortal(db, ex.Message, ex.StackTrace);
                return BadRequest(Entidades.ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                var appError = new Aplicacao.ApplicationError();
                appError.EnviarErroPortal(db, ex.Message, ex.StackTrace);
                return InternalServerError(ex);
            }
        }

        // POST: api/UsuariosRastreamentoMobile
        public IHttpActionResult Post([FromBody]List<TAB_UsuariosRastreamento> usuarioRastreamentos)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();
                List<TAB_UsuariosRastreamento> listaPosicaoRastreamento = new List<TAB_UsuariosRastreamento>();

                foreach (var usuarioRastreamento in usuarioRastreamentos)
                {
                    // Only Data, Latitude and Longitude are copied from each posted item, and the
                    // owner is always the active user, whatever the payload carries.
                    TAB_UsuariosRastreamento posicaoRastreamento = new TAB_UsuariosRastreamento()
                    {
                        TAB_Usuarios = db.TAB_Usuarios.Find(db.UsuarioAtivo.Cod),
                        Data = usuarioRastreamento.Data,
                        Latitude = usuarioRastreamento.Latitude,
                        Longitude = usuarioRastreamento.Longitude
                    };
                    listaPosicaoRastreamento.Add(posicaoRastreamento);
                }

                // All rows go in one SaveChanges, so they are saved together or not at all; an
                // empty list saves nothing and still returns 200.
                db.TAB_UsuariosRastreamento.AddRange(listaPosicaoRastreamento);
                db.SaveChanges();
                return Ok();
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                var appError = new Aplicacao.ApplicationError();
                appError.EnviarErroPortal(db, ex.Message, ex.StackTrace);
                return BadRequest(Entidades.ErrosAPI.MontaRetorno(ex));
            }
            catch (Exception ex)
            {
                var appError = new Aplicacao.ApplicationError();
                appError.EnviarErroPortal(db, ex.Message, ex.StackTrace);
                return InternalServerError(ex);
            }
        }
    }
}

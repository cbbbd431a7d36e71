/*
 * Exposes a POST endpoint that validates the request as an automatic-routine call, loads a stored
 * SQL routine by its key and runs that routine's SQL text against the database. A failure of the
 * SQL does not fail the request: the exception message and the routine's notification settings go
 * into a failure notice for the failure handler, and the endpoint still answers 200. Only errors
 * outside that inner block, such as a rejected validation, produce a 500 response.
 */
using System;
using System.Web.Http;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api/RotinasAutomaticas")]
    public class RotinaAutomaticaRotinasSQLController : ApiController
    {
        private DataBaseEntities _db;

        [System.Web.Http.HttpPost]
        [Route("RotinasSQL")]
        public IHttpActionResult Post([FromBody] int codRotinaSQL)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                // The context is created only after validation passes, and the failure handler
                // below reuses this same instance.
                _db = new DataBaseEntities(true);

                var rotinaSql = _db.TAB_RotinasAutomaticasRotinasSQL.Find(codRotinaSQL);
                try
                {
                    // The scalar result is discarded; only whether the command completes or throws
                    // matters here.
                    _db.ExecutaSQLCommandScalar(rotinaSql.SQLExecutar, true);
                }
                catch (Exception e)
                {
                    // The notice carries the exception message joined to the routine description,
                    // plus the routine's own choices on whether and how to notify (message,
                    // e-mail, target users and address).
                    var mvAvisoFalha = new MV_AvisoFalha
                    {
                        AssuntoAvisoFalha = "Aviso de falha ao executar rotina sql",
                        RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.RotinasSQL,
                        ErroFalhaExecucaoRotinasAutomaticas = String.Format("{0} - Rotina SQL {1}", e.Message, rotinaSql.Descricao),
                        NaoEnviarAvisoFalha = rotinaSql.NaoEnviarAvisoFalha,
                        EnviarMensagemFalha = rotinaSql.EnviarMensagemFalha,
                        EnviarEmailFalha = rotinaSql.EnviarEmailFalha,
                        CodUsuariosMensagemFalha = rotinaSql.CodUsuariosMensagemFalha.Int(),
                        EmailFalha = rotinaSql.EmailFalha
                    };
                    new TratarFalhaRotinasAutomaticas(_db).TratarFalha(mvAvisoFalha);
                }
                return Ok();
            }
            catch (RegraDeNegocioException exception)
            {
                // Both handlers return the same 500; the first only separates business-rule
                // exceptions from the rest.
                return InternalServerError(exception);
            }
            catch (Exception exception)
            {
                return InternalServerError(exception);
            }
        }
    }
}

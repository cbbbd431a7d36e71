/*
 * Serves PDV settings for one company over HTTP GET. The request is validated first. TAB_Empresas
 * rows matching codEmpresa are then projected into Configuracoes, pairing each row's PAF send
 * start date with values read from db.ConfGeral and db.UsuarioAtivo.
 */
using Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using System.Web.Routing;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class ConfiguracoesPDVCalterioController : ApiController
    {
        [HttpGet]
        [Route("Calterio/ConfiguracoesPDV")]
        public IHttpActionResult GetConfiguracoesPDVCalterio_V1([FromUri]int codEmpresa)
        {
            // Runs outside the try, so anything it throws skips the 400 and 500 mapping below.
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                DataBaseEntities db = new DataBaseEntities();

                // The query is deferred, so nothing reaches the database until ToList.
                var configuracoes = db.TAB_Empresas.Where(emp => emp.Cod == codEmpresa).Select
                    (
                        emp => new Configuracoes
                        {
                            _DataInicioEnvioArquivosPAF = emp.DataInicioEnvioArquivosPAF,
                            CodConsumidorFinal = db.ConfGeral.CodClientesConsumidorFinal,
                            CodVendedorPadrao = db.UsuarioAtivo.CodFuncionarios
                        }
                    );

                // An unmatched codEmpresa still yields 200 with an empty array.
                return Ok(configuracoes.ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule failures become 400 carrying only the message, and any other
                // exception becomes 500.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
    }
}

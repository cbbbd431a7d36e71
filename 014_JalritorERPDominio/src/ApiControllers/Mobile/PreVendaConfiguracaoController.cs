/*
 * Serves mobile clients the price tables for a company and customer. The request is validated, a
 * database context is opened, and the price tables are loaded through the configurator query. They
 * are wrapped in a pre-sale configurator object and returned as 200 OK. Failures are reported to
 * the portal and mapped to 400 or 500.
 */
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Configurador;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class PreVendaConfiguracaoController : ApiController
    {
        [HttpGet]
        [Route("PrevendaConfiguradorPrecoMobile")]
        public IHttpActionResult GetPrevendaPrecos([FromUri] int codEmpresa, int codCliente)
        {
            // Declared outside the try and left null so both catch blocks can pass it to the error
            // reporter even when validation fails before it is created.
            DataBaseEntities entidades = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                entidades = new DataBaseEntities();
                var consulta = new ConsultaConfigurador(entidades);
                var tabelasPrecos = consulta.CarregaraTabelaPrecos(codEmpresa, codCliente, false);
                var apiTabelaPreco = new PreVendaConfigurador(tabelasPrecos);
                return Ok(apiTabelaPreco);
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

/*
 * Accepts a POST from mobile clients carrying a list of synchronization log entries and stores
 * them. After request validation, each incoming SincronizacaoLog is copied into an
 * MV_MobileSincronizacaoLog by MontaEntidadeSincronizacaoLog, and the whole list goes to
 * GravarMobileSincronizacaoLog.Gravar in one call. Unlike the GET endpoints, no error is sent to
 * the portal: business-rule exceptions become 400, HttpResponseException is rethrown, and anything
 * else becomes 500.
 */
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MobileSincronizacaoLog;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MobileSincronizacaoLog.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class SincronizacaoLogMobileController : ApiController
    {
        [HttpPost]
        [Route("SincronizacaoLogMobile")]
        public IHttpActionResult PostSincronizacaoLog([FromBody] List<SincronizacaoLog> sincronizacaoLogs)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                var contexto = new DataBaseEntities();

                List<MV_MobileSincronizacaoLog> entidadesSincronizacao = new List<MV_MobileSincronizacaoLog>();

                // A missing body leaves sincronizacaoLogs null, so the foreach throws and the
                // request ends in the generic 500 branch; an empty list reaches Gravar with no
                // entries.
                foreach (SincronizacaoLog sincronizacaoLogApi in sincronizacaoLogs)
                    entidadesSincronizacao.Add(MontaEntidadeSincronizacaoLog(sincronizacaoLogApi));

                new GravarMobileSincronizacaoLog(contexto).Gravar(entidadesSincronizacao, true);

                return Ok();
            }
            catch (RegraDeNegocioException RegraEx)
            {
                return BadRequest(ErrosAPI.MontaRetorno(RegraEx));
            }
            catch (HttpResponseException Ex)
            {
                // Rethrown instead of being turned into 500, so the response it carries reaches
                // the client.
                throw Ex;
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Copies the fields one to one; only the user field changes name, from CodUsuario to
        /// CodUsuarios.
        /// </summary>
        private MV_MobileSincronizacaoLog MontaEntidadeSincronizacaoLog(SincronizacaoLog sincronizacaoLog)
        {
            return new MV_MobileSincronizacaoLog()
            {
                Cod = sincronizacaoLog.Cod,
                Entidade = sincronizacaoLog.Entidade,
                CodUsuarios = sincronizacaoLog.CodUsuario,
                DataInicioApi = sincronizacaoLog.DataInicioApi,
                DataFimApi = sincronizacaoLog.DataFimApi,
                DataInicioGravar = sincronizacaoLog.DataInicioGravar,
                DataFimGravar = sincronizacaoLog.DataFimGravar,
                Operacao = sincronizacaoLog.Operacao,
                QuantidadeRegistros = sincronizacaoLog.QuantidadeRegistros,
                SincronizacaoID = sincronizacaoLog.SincronizacaoID,
                TempoTotal = sincronizacaoLog.TempoTotal
            };
        }
    }
}

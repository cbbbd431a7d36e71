/*
 * Exposes a POST endpoint that cancels pre-sales left too long in a status, as driven by a stored
 * cancellation configuration. After validation it loads the configuration and, for the pre-sale
 * document type, queries candidates through CarregaListaPreVendas and cancels each through
 * CancelarPreVenda. A business-rule failure on one pre-sale is reported through
 * TratarFalhaExecucaoRotinaAutomatica and the loop moves on to the next. Any other exception stops
 * the run, is written as an automatic-routine log entry and returns 500. The _db field is shared
 * by Post and both helpers and can be replaced mid-loop, so each call uses whichever context is
 * current.
 */
using System.Collections.Generic;
using System.Data.Entity;
using System.Data.Entity.SqlServer;
using System.Linq;
using LinqKit;
using System.Web.Http;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public class RotinasAutomaticasCancelamentoDocumentosController : ApiController
    {
        /// <summary>
        /// Set per request in Post and reassigned after a failed cancellation; the helpers read it
        /// rather than taking a context parameter.
        /// </summary>
        private DataBaseEntities _db;

        [HttpPost]
        [Route("RotinasAutomaticas/CancelamentoDocumentos")]
        public IHttpActionResult Post([FromBody] int codConfiguracaoCancelamentoDocumentos)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                _db = new DataBaseEntities(true);
                var configuracao = _db.TAB_RotinasAutomaticasCancelamentoDocumentos.Find(codConfiguracaoCancelamentoDocumentos);
                // Only PreVenda has a case, so any other document type does nothing and the
                // request still returns Ok.
                switch (configuracao.TipoDocumento)
                {
                    case TipoDocumento.PreVenda:
                        var prevendas = CarregaListaPreVendas(configuracao);
                        foreach (var preVenda in prevendas)
                        {
                            // Cancellation request with Situacao "C" and fixed reason texts; a
                            // configuration without a cancellation reason passes 0 through
                            // GetValueOrDefault.
                            var mvPreVenda = new RegrasDeNegocio.PreVenda.Entidades.MV_PreVenda
                            {
                                Cod = preVenda.Cod,
                                Situacao = "C",
                                MotivoCancelamento = "Cancelado via rotinas automáticas",
                                CodMotivoCancelamento = configuracao.CodMotivoCancelamento.GetValueOrDefault(),
                                TextoInteracaoPreVenda = "Cancelado via rotinas automáticas"
                            };
                            try
                            {
                                new CancelarPreVenda(_db).Cancelar(mvPreVenda, true);
                            }
                            catch (RegraDeNegocioException e)
                            {
                                // A fresh context replaces the one used by the failed
                                // cancellation, so entities that attempt tracked are left behind;
                                // the failure handler and the later iterations' CancelarPreVenda
                                // run on this new instance.
                                _db = new DataBaseEntities();
                                TratarFalhaExecucaoRotinaAutomatica($"{e.Message}. Pré-venda [{preVenda.Cod}]", configuracao);
                            }
                        }
                        break;
                }
                return Ok();
            }
            catch (RegraDeNegocioException exception)
            {
                return InternalServerError(exception);
            }
            catch (Exception exception)
            {
                try
                {
                    // Logged under the pre-sale cancellation routine with the exception message as
                    // description.
                    var ultimoLog = new MV_RotinasAutomaticasLog { Rotina = RotinaRotinasAutomaticas.CancelamentoDocumentosPreVenda, Data = DateTime.Now, Descricao = exception.Message };
                    new GravarRotinasAutomaticasLog(_db).Gravar(ultimoLog, true);
                }
                catch (RegraDeNegocioException)
                {}
                return InternalServerError(exception);
            }
        }

        /// <summary>
        /// Selects pre-sales whose Status is not 1 and Situacao is "N", that have a status date and
        /// have stayed past TempoPermanenciaStatus hours. Example: with 48 hours and a status date
        /// 49 hours ago, DateAdd gives a time one hour in the past, which is before now, so the row
        /// qualifies. Null company and status are projected as 0.
        /// </summary>
        private List<MV_PreVenda> CarregaListaPreVendas(TAB_RotinasAutomaticasCancelamentoDocumentos configuracao)
        {
            var query = from pre in _db.TAB_PreVenda
                        where pre.Status != 1 &&
                            pre.Situacao.Equals("N") &&
                            (pre.DataInclusaoStatus ?? DateTime.MinValue) > DateTime.MinValue &&
                            SqlFunctions.DateAdd("hh", (double)configuracao.TempoPermanenciaStatus, pre.DataInclusaoStatus ?? DateTime.MinValue) < DateTime.Now
                        select new MV_PreVenda
                        {
                            Cod = pre.Cod,
                            CodEmpresas = pre.CodEmpresas ?? 0,
                            CodStatus = pre.Status ?? 0
                        };
            // Starts from an always-true predicate so the optional filters can be ANDed on; with
            // no filter lists, every row of the base query is returned.
            var prevendaFiltro = LinqKit.PredicateBuilder.True<MV_PreVenda>();
            // An empty or absent company list means no company restriction.
            if (configuracao.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas?.Count > 0)
            {
                var empresas = configuracao.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Select(x => x.CodEmpresas);
                prevendaFiltro = PredicateBuilder.And(prevendaFiltro, x => empresas.Contains(x.CodEmpresas));
            }

            if (configuracao.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Count > 0)
            {
                // An empty status list likewise means no status restriction.
                var status = configuracao.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Select(x => x.CodPreVendaStatus);
                prevendaFiltro = PredicateBuilder.And(prevendaFiltro, x => status.Contains(x.CodStatus));
            }

            // AsExpandable lets LinqKit inline the combined predicate so Entity Framework can
            // translate it, with each Contains over the local lists becoming an IN clause.
            return query.AsExpandable().Where(prevendaFiltro).ToList();
        }

        /// <summary>
        /// Fills a failure notice from the configuration's notification settings; subject and log
        /// routine are set only for PreVenda, the sole handled type.
        /// </summary>
        private void TratarFalhaExecucaoRotinaAutomatica(string erro, TAB_RotinasAutomaticasCancelamentoDocumentos configuracaoCancelamentoDocumentos)
        {

            var mvAvisoFalha = new MV_AvisoFalha();
            switch (configuracaoCancelamentoDocumentos.TipoDocumento)
            {
                case TipoDocumento.PreVenda:
                    mvAvisoFalha.AssuntoAvisoFalha = "Aviso de falha ao cancelar pré-venda";
                    mvAvisoFalha.RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.CancelamentoDocumentosPreVenda;
                    break;
            }
            mvAvisoFalha.ErroFalhaExecucaoRotinasAutomaticas = erro;
            mvAvisoFalha.NaoEnviarAvisoFalha = configuracaoCancelamentoDocumentos.NaoEnviarAvisoFalha;
            mvAvisoFalha.EnviarMensagemFalha = configuracaoCancelamentoDocumentos.EnviarMensagemFalha;
            mvAvisoFalha.EnviarEmailFalha = configuracaoCancelamentoDocumentos.EnviarEmailFalha;
            mvAvisoFalha.CodUsuariosMensagemFalha = configuracaoCancelamentoDocumentos.CodUsuariosMensagemFalha.Int();
            mvAvisoFalha.EmailFalha = configuracaoCancelamentoDocumentos.EmailFalha;
            // The notice takes the first configured company in the collection's order as its
            // company.
            mvAvisoFalha.CodEmpresa = ((decimal)configuracaoCancelamentoDocumentos.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Select(x => x.CodEmpresas).FirstOrDefault()).Int();
            // Runs on the current _db, which after a failed cancellation is the fresh context
            // created in Post.
            new TratarFalhaRotinasAutomaticas(_db).TratarFalha(mvAvisoFalha);
        }
    }
}

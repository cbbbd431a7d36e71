/*
 * Exposes a POST endpoint that runs one card-reconciliation routine, identified by its code,
 * against the provider set in its TAB_RotinasAutomaticasConciliadoraCartoes record. After the
 * request is validated, the record is loaded and a start date is derived from its last run or base
 * date. The provider's Integracao class is then called to fetch payments and optionally settle
 * titles. DataUltimaExecucao is updated and saved so the next call resumes from there. Failures
 * inside a run become MV_AvisoFalha notices through GerarAvisoFalha and the call still returns Ok,
 * while validation errors or a missing record return a 500.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.BoaVista;
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Conciltec;
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Stone;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using ConciliadoraCartao = Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api/RotinasAutomaticas")]
    public class RotinasAutomaticasConciliadoraCartoesController : ApiController
    {
        /// <summary>
        /// Created in Post for each request; GerarAvisoFalha uses it too, so it must be set before
        /// any failure notice is generated.
        /// </summary>
        private DataBaseEntities _db;

        [HttpPost]
        [Route("ConciliadoraCartoes")]
        public IHttpActionResult Post([FromBody] int codRotina)
        {
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);

                _db = new DataBaseEntities(true);

                TAB_RotinasAutomaticasConciliadoraCartoes tabRotinaConciliadoraCartoes = _db.TAB_RotinasAutomaticasConciliadoraCartoes.Find(codRotina);

                // A missing record throws before the inner try, so no failure notice is raised and
                // the outer catch turns it into a 500.
                if (tabRotinaConciliadoraCartoes == null)
                    throw new Exception("Rotina de conciliação de cartões não encontrada. [" + codRotina + "]");

                try
                {
                    // A null DataUltimaExecucao becomes DateTime.MinValue, which the next check
                    // replaces with DataBase, or with today when DataBase is also null.
                    DateTime dataInicial = (tabRotinaConciliadoraCartoes.DataUltimaExecucao ?? DateTime.MinValue).Date;
                    if (dataInicial == DateTime.MinValue)
                        dataInicial = (tabRotinaConciliadoraCartoes.DataBase ?? DateTime.Now).Date;

                    if (tabRotinaConciliadoraCartoes.ConciliadoraCartao == ConciliadoraCartao.BoaVista)
                    {
                        // CodBandeirasCartao and CodEmpresas hold comma-separated codes, e.g.
                        // "1,3" gives [1, 3]; a null or non-numeric list throws and is reported by
                        // the inner catch, while a null CodEmpresas just leaves the company list
                        // empty.
                        List<int> codBandeiraCartao = tabRotinaConciliadoraCartoes.CodBandeirasCartao.Split(',').Select(x => int.Parse(x)).ToList();
                        List<int> codEmpresas = new List<int>();
                        if (tabRotinaConciliadoraCartoes.CodEmpresas != null)
                            codEmpresas = tabRotinaConciliadoraCartoes.CodEmpresas.Split(',').Select(x => int.Parse(x)).ToList();

                        List<string> ErroEnvio = new List<string>();

                        // Origem chooses between sending titles and sending notes; both pass
                        // DataBase, not the derived dataInicial, as their date.
                        if (tabRotinaConciliadoraCartoes.Origem.GetValueOrDefault() == OrigemRotinasAutomaticasConciliadoras.Financeiro)
                            new IntegracaoTitulos(_db, tabRotinaConciliadoraCartoes.ChaveAcesso, tabRotinaConciliadoraCartoes.ChaveSecreta).EnviarDadosTitulos(codEmpresas, codBandeiraCartao, tabRotinaConciliadoraCartoes.DataBase ?? DateTime.MinValue);
                        else
                            new IntegracaoNotas(_db, tabRotinaConciliadoraCartoes.ChaveAcesso, tabRotinaConciliadoraCartoes.ChaveSecreta).EnviarDadosNotas(codEmpresas, codBandeiraCartao, tabRotinaConciliadoraCartoes.DataBase ?? DateTime.MinValue);

                        if (ErroEnvio.Any())
                        {
                            // Change detection is off while notices are generated; the finally
                            // block also turns it back on if a notice fails.
                            _db.Configuration.AutoDetectChangesEnabled = false;

                            foreach (var erro in ErroEnvio)
                                GerarAvisoFalha(tabRotinaConciliadoraCartoes, erro, "Rotina envio vendas");

                            _db.Configuration.AutoDetectChangesEnabled = true;
                        }

                        // BuscarPagamentos reports settlement problems as a returned text; a null
                        // or empty text means no notice is raised.
                        String erroBaixa = new Integracoes.ConciliadorasCartoes.BoaVista.Integracao(_db, tabRotinaConciliadoraCartoes.ChaveAcesso, tabRotinaConciliadoraCartoes.ChaveSecreta)
                            .BuscarPagamentos(dataInicial, tabRotinaConciliadoraCartoes.BaixarTitulosAutomaticamente.GetValueOrDefault());

                        if (!string.IsNullOrEmpty(erroBaixa))
                        {
                            GerarAvisoFalha(tabRotinaConciliadoraCartoes, erroBaixa, "Rotina baixa de títulos");
                        }

                        // Boa Vista and Conciltec store two days before now, so the next run
                        // starts two days back and overlaps the previous window.
                        tabRotinaConciliadoraCartoes.DataUltimaExecucao = DateTime.Now.AddDays(-2);
                    }
                    else if (tabRotinaConciliadoraCartoes.ConciliadoraCartao == ConciliadoraCartao.Conciltec)
                    {
                        new Integracoes.ConciliadorasCartoes.Conciltec.Integracao(_db, tabRotinaConciliadoraCartoes.ChaveAcesso)
                            .BuscarPagamentos(dataInicial, tabRotinaConciliadoraCartoes.BaixarTitulosAutomaticamente.GetValueOrDefault());
                        tabRotinaConciliadoraCartoes.DataUltimaExecucao = DateTime.Now.AddDays(-2);
                    }
                    else if (tabRotinaConciliadoraCartoes.ConciliadoraCartao == ConciliadoraCartao.Stone)
                    {
                        // Stone is queried one day at a time. Example: last run on day D-3 and
                        // today D gives totalDias 3, fetching D-3, D-2 and D-1; dataInicial ends
                        // at D and is stored, so a second call on day D fetches nothing.
                        if (dataInicial.Date < DateTime.Now.Date)
                        {
                            int totalDias = ((DateTime.Now.Date).Subtract(dataInicial)).TotalDays.Int();

                            for (int i = 0; i < totalDias; i++)
                            {
                                new Integracoes.ConciliadorasCartoes.Stone.Integracao(_db, tabRotinaConciliadoraCartoes.ChaveAcesso, tabRotinaConciliadoraCartoes.ChaveSecreta, tabRotinaConciliadoraCartoes.CodigoIndentificador)
                                    .BuscarPagamentos(dataInicial, tabRotinaConciliadoraCartoes.BaixarTitulosAutomaticamente.GetValueOrDefault(), tabRotinaConciliadoraCartoes.CodEmpresas.Int());
                                dataInicial = dataInicial.AddDays(1);
                            }

                            tabRotinaConciliadoraCartoes.DataUltimaExecucao = dataInicial;
                        }
                    }
                    // Marking the entry modified saves the whole record regardless of change
                    // tracking.
                    _db.Entry(tabRotinaConciliadoraCartoes).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();
                }
                catch (Exception e)
                {
                    // Any failure during the run, including parsing or saving, becomes a notice
                    // and is not rethrown, so the endpoint still answers Ok.
                    GerarAvisoFalha(tabRotinaConciliadoraCartoes, e.Message, "Rotina");
                }
                finally
                {
                    _db.Configuration.AutoDetectChangesEnabled = true;
                }

                return Ok();
            }
            catch (Jalritor.Util.UI.Mensagens.Exception.RegraDeNegocioException e)
            {
                // Both branches return a 500 with the exception; this path is reached by
                // validation failures and a missing record.
                return InternalServerError(e);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// Builds the notice text from the message, the prefix and the routine description, e.g.
        /// "Timeout - Rotina Loja" for message "Timeout" and description "Loja". It copies the
        /// routine's notification settings before handing the notice to
        /// TratarFalhaRotinasAutomaticas.
        /// </summary>
        private void GerarAvisoFalha(TAB_RotinasAutomaticasConciliadoraCartoes tabRotinas, String mensagem, String prefixoMensagem)
        {
            MV_AvisoFalha avisoFalha = new MV_AvisoFalha
            {
                AssuntoAvisoFalha = "Aviso de falha ao executar a rotina de conciliação de cartões",
                RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.IntegracaoConciliadorasCartoes,
                ErroFalhaExecucaoRotinasAutomaticas = String.Format("{0} - " + prefixoMensagem + " {1}", mensagem, tabRotinas.Descricao),
                NaoEnviarAvisoFalha = tabRotinas.NaoEnviarAvisoFalha,
                EnviarMensagemFalha = tabRotinas.EnviarMensagemFalha,
                EnviarEmailFalha = tabRotinas.EnviarEmailFalha,
                CodUsuariosMensagemFalha = tabRotinas.CodUsuariosMensagemFalha.Int(),
                EmailFalha = tabRotinas.EmailFalha
            };

            new TratarFalhaRotinasAutomaticas(_db).TratarFalha(avisoFalha);
        }
    }
}

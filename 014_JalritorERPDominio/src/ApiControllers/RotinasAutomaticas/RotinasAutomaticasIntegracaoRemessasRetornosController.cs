/*
 * Runs one stored automatic routine that exchanges bank files, chosen by the integer code posted
 * to the endpoint. The routine's TipoIntegracao and FinalidadeIntegracao pick the path. For
 * remittances, each selected bank gets a collection or payment file, which is sent through Finnet
 * and then recorded on the titles. For returns, files are downloaded from Finnet mailboxes (and
 * collection returns are also pulled from other intermediaries) and imported. When the routine
 * asks for it, the imported titles are then settled through another API call. Every helper works
 * on the per-request _db context, which Post must create first, and business-rule failures go
 * through TratarFalhaExecucaoRotinaAutomatica, which raises the routine's failure notice.
 */
#region Using

using Jalritor.Boleto;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Remessas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Remessas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Retornos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoRemessasRetornos.Finnet;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Finnet;
using Jalritor.Integracoes.Finnet.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using LinqKit;
using System.Data;
using System.Data.Entity.Core.Objects;
using System.IO;
using System.Web;
using System.Web.UI;
using MV_Filtros = Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades.MV_Filtros;
using MV_Titulos = Jalritor.Boleto.Cobranca.Retorno.Entidades.MV_Titulos;
using EnviarArquivos = Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoRemessasRetornos.Finnet.EnviarArquivos;
using MV_RemessaPagamento = Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades.MV_RemessaPagamento;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;


#endregion

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public class RotinasAutomaticasIntegracaoRemessasRetornosController : ApiController
    {
        /// <summary>
        /// Entity context shared by every helper method below; it stays null until Post assigns it,
        /// so no helper may run before that point.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// Bound to POST api/RotinasAutomaticas/IntegracaoRemessasRetornos; the body is a bare
        /// integer holding the routine's Cod.
        /// </summary>
        [HttpPost]
        [Route("RotinasAutomaticas/IntegracaoRemessasRetornos")]
        public IHttpActionResult Post([FromBody] int codRotinasAutomaticas)
        {
            // The outer try turns every exception into a 500 response. Only business-rule
            // exceptions that reach the inner catch also trigger the failure notice.
            try
            {
                // Request validation runs before the database context is created.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                _db = new DataBaseEntities(true);
                // When the new-format bank file feature is switched off, the request succeeds with
                // 200 and does no work.
                if (_db.ConfGeral.HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato == false)
                    return Ok();
                // Find returns null for an unknown code. The next call then throws a
                // NullReferenceException, which skips the failure notice and surfaces through the
                // generic catch as a 500.
                var tabRotinasAutomaticasIntegracaoRemessasRetornos = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Find(codRotinasAutomaticas);
                // Banks come from the routine's linked bank list, already filtered by integration
                // type (see RetornaBancosIntegrar).
                var bancos = RetornaBancosIntegrar(tabRotinasAutomaticasIntegracaoRemessasRetornos);
                try
                {
                    // Tipo and Finalidade are each switched with explicit cases only, so any other
                    // value falls through and the request still returns 200.
                    switch (tabRotinasAutomaticasIntegracaoRemessasRetornos.TipoIntegracao)
                    {
                        case RotinasAutomaticasTipoIntegracao.Remessa:
                            // Company codes linked to the routine. Collection remittances use only
                            // the first of them; payment remittances use the whole list.
                            var codEmpresas = tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.Select(x => x.CodEmpresas).ToList();
                            // Each bank is processed on its own, but an exception from one bank
                            // stops the loop, and later banks are not generated in this run.
                            foreach (var bank in bancos)
                            {
                                switch (tabRotinasAutomaticasIntegracaoRemessasRetornos.FinalidadeIntegracao)
                                {
                                    case RotinasAutomaticasFinalidadeIntegracao.Cobranca:
                                        // DataBase from the routine is converted to a DateTime and
                                        // passed as the lower date bound for selecting titles.
                                        GerarRemessaCobranca(bank, codEmpresas, ConversorHelper.Date(tabRotinasAutomaticasIntegracaoRemessasRetornos.DataBase));
                                        break;

                                    case RotinasAutomaticasFinalidadeIntegracao.Pagamentos:
                                        GerarRemessaPagamentos(bank, codEmpresas, ConversorHelper.Date(tabRotinasAutomaticasIntegracaoRemessasRetornos.DataBase));
                                        break;
                                }
                            }
                            break;

                        case RotinasAutomaticasTipoIntegracao.Retorno:
                            // Splits the return banks into Finnet banks, whose files are
                            // downloaded from the mailbox, and all others.
                            var bancosFinnet = bancos.Where(x => x.IntermediadorPagamento == TipoDeIntermediadorPagamento.Finnet).ToList();
                            // Except leaves the non-Finnet banks. It compares entity references,
                            // which works because both lists hold the same tracked instances.
                            var bancosOutrosIntermediadores = bancos.Except(bancosFinnet).ToList();
                            switch (tabRotinasAutomaticasIntegracaoRemessasRetornos.FinalidadeIntegracao)
                            {
                                case RotinasAutomaticasFinalidadeIntegracao.Cobranca:

                                    // Any bank at all enables the collection path, whether it is
                                    // Finnet or not.
                                    if (bancos.Any())
                                    {
                                        // One list collects imported return titles from every
                                        // source. Each loader appends to it by ref, and the
                                        // combined list is used for settlement.
                                        var titulosRetornos = new List<MV_Titulos>();
                                        if (bancosFinnet.Any())
                                            CarregarRetornosCobrancasFinnet(ref titulosRetornos, bancosFinnet, tabRotinasAutomaticasIntegracaoRemessasRetornos);

                                        // Non-Finnet banks are queried one by one through the API
                                        // communication mode, limited to today's date.
                                        foreach (var b in bancosOutrosIntermediadores)
                                        {
                                            // A per-bank try lets one failing bank be reported
                                            // without stopping the others.
                                            try
                                            {
                                                // Today's date is used as both the start and end of
                                                // the range, as a short date string. UpdatePanel is
                                                // a fresh web control handed to the import filter.
                                                MV_Filtros filtros = new MV_Filtros
                                                {
                                                    TipoComunicacao = TipoComunicacao.API,
                                                    TAB_Bancos = b,
                                                    DataInicial = DateTime.Now.ToShortDateString(),
                                                    DataFinal = DateTime.Now.ToShortDateString(),
                                                    UpdatePanel = new UpdatePanel(),
                                                    NumeroBancoArquivo = b.NumeroBanco.GetValueOrDefault(),
                                                    TipoImportacao = RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados.TipoImportacao.RotinasAutomaticasAPI,
                                                    DescricaoRorinaAutomatica = string.Format("{0}-{1}", tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod, tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao),
                                                };
                                                // CarregarRetornosBoletos appends the titles found
                                                // for this bank to titulosRetornos.
                                                new RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Retornos(filtros, _db).CarregarRetornosBoletos(ref titulosRetornos);
                                            }
                                            catch (RegraDeNegocioException rex)
                                            {
                                                // A message naming the unique constraint on
                                                // collection returns means the return was already
                                                // imported, so it is skipped without a notice. Any
                                                // other business error is reported and the loop
                                                // continues.
                                                if (!rex.Message.ToLower().Contains("uq_tab_financeirotituloscobrancasretornos"))
                                                    TratarFalhaExecucaoRotinaAutomatica(rex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                                            }
                                        }

                                        // Settlement runs only when the routine enables it and at
                                        // least one return title was gathered. With zero titles,
                                        // no settlement call is made.
                                        if (tabRotinasAutomaticasIntegracaoRemessasRetornos.FazerBaixaLiquidacaoTitulos && titulosRetornos.Count > 0)
                                            BaixarTitulosCobrancas(bancos, titulosRetornos, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                                    }
                                    break;

                                // Payment returns are processed only for Finnet banks; any other
                                // banks in the list are ignored on this path.
                                case RotinasAutomaticasFinalidadeIntegracao.Pagamentos:
                                    if (bancosFinnet.Any())
                                    {
                                        // The payment loader appends Retorno records to this list
                                        // by ref, and the same list then drives
                                        // BaixarTitulosPagamentos.
                                        var titulosPagamentosRetornos = new List<Retorno>();
                                        CarregarRetornosPagamentosFinnet(ref titulosPagamentosRetornos, bancosFinnet, tabRotinasAutomaticasIntegracaoRemessasRetornos);

                                        if (tabRotinasAutomaticasIntegracaoRemessasRetornos.FazerBaixaLiquidacaoTitulos && titulosPagamentosRetornos.Count > 0)
                                            BaixarTitulosPagamentos(bancosFinnet, titulosPagamentosRetornos, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                                    }
                                    break;
                            }
                            break;
                    }
                }
                catch (RegraDeNegocioException rex)
                {
                    // The failure is recorded with the routine's notification settings first. The
                    // exception is then raised again, so the outer catch returns 500.
                    TratarFalhaExecucaoRotinaAutomatica(rex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                    throw new RegraDeNegocioException(rex.Message);
                }

                return Ok();
            }
            catch (RegraDeNegocioException rex)
            {
                // Business-rule errors are returned as 500 carrying the exception, the same as
                // unexpected errors.
                return InternalServerError(rex);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        #region Métodos

        /// <summary>
        /// Loads the TAB_Bancos rows linked to the routine, filtered by integration type.
        /// Remittances keep Finnet banks only. Returns keep any bank that uses some intermediary,
        /// plus banks set to CNAB file communication. An empty link list yields an empty result.
        /// </summary>
        private List<TAB_Bancos> RetornaBancosIntegrar(TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos)
        {
            var codBancos = tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Select(x => x.CodBancos).ToList();
            // The predicate starts as true and gets exactly one And clause below, so it ends as
            // that single condition.
            var predicate = PredicateBuilder.True<TAB_Bancos>();
            var query = _db.TAB_Bancos.Where(banc => codBancos.Contains(banc.Cod));
            if (tabRotinasAutomaticasIntegracaoRemessasRetornos.TipoIntegracao == RotinasAutomaticasTipoIntegracao.Remessa)
                predicate = predicate.And(x => x.IntermediadorPagamento == TipoDeIntermediadorPagamento.Finnet);
            else
                predicate = predicate.And(x => x.IntermediadorPagamento != TipoDeIntermediadorPagamento.NaoUtiliza || x.TipoComunicacao == TipoComunicacao.ArquivoCNAB);

            // AsExpandable lets LinqKit expand the composed predicate into an expression Entity
            // Framework can translate to SQL.
            return query.AsExpandable().Where(predicate).ToList();
        }

        /// <summary>
        /// Builds a collection remittance for one Finnet bank. It selects the pending titles,
        /// generates a file, sends it, then records an occurrence per title. A single batch then
        /// marks the titles as sent and stores the new file sequence. When no titles qualify,
        /// nothing is generated or sent.
        /// </summary>
        private void GerarRemessaCobranca(TAB_Bancos tabBancos, List<int> codEmpresas, DateTime dataBase)
        {
            // SQL statements gathered here run together in one VariasEtapasSQLNew call after all
            // occurrences are written.
            var consultas = new List<string>();
            var sequencialArquivo = 0;
            var dtRetornoRemessa = new DataTable();

            // Two lookups for the same bank: the MV_Banco model used for sending and auditing, and
            // the bank data whose SequenciaArquivo gives the next file number.
            MV_Banco retBanco = new PesquisarBancos(_db).RetornaEntidadeBancos(tabBancos);
            var dadosBanco = new PesquisarBancos(_db).PegaDadosBanco(tabBancos);

            // Next file number is the stored sequence plus one, for example 41 becomes 42. It is
            // written back to the bank only in the final batch.
            sequencialArquivo = dadosBanco.SequenciaArquivo + 1;

            RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Entidades.MV_Filtros filtrosRemessas = new RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Entidades.MV_Filtros
            {
                CodBancos = tabBancos.Cod,
                CodEmpresas = codEmpresas?.Count > 0 ? codEmpresas[0] : 0,
                DataInicial = dataBase.Date.ToShortDateString(),
                EnviarRemessaIntegracao = true,
                RotinasAutomaticas = true,
                SequenciaArquivo = sequencialArquivo,
                TipoArquivo = "B"
            };

            RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Remessas remessas = new RegrasDeNegocio.Financeiro.Cobrancas.Remessas.Remessas(filtrosRemessas, _db);
            // The bank's XML download flag is passed as false when it is null.
            dtRetornoRemessa = remessas.RetornaTitulos(tabBancos.HabilitarDownloadXmlNFe.GetValueOrDefault());

            if (dtRetornoRemessa.Rows.Count > 0)
            {
                // Builds the file from the selected rows. The returned MV_Arquivo also names the
                // bank column that holds its sequence (CampoBancoAtualizarSequencial).
                MV_Arquivo arquivo = remessas.asTitulos(dtRetornoRemessa).GerarRemessa(tabBancos);

                // The cobrança sequence on the in-memory bank model is advanced by one before the
                // model goes to Enviar.
                retBanco.IntermediadorPagamentoSequencialCobranca += 1;

                // The file is sent before any title is marked as sent. If an exception occurs
                // here, the title updates below never run.
                new EnviarArquivos(_db).Enviar(retBanco, arquivo);

                try
                {
                    GravarFinanceiroOcorrencias _GOF = new GravarFinanceiroOcorrencias(_db);
                    // Each row must contain CodTitulo and CodigoBarras columns. One occurrence is
                    // written per title, and one UPDATE is queued per title.
                    foreach (DataRow titulos in dtRetornoRemessa.Rows)
                    {
                        // The second Gravar argument is false for every occurrence written in this
                        // controller.
                        _GOF.Gravar(new MV_FinanceiroOcorrencias()
                        {
                            CodBancos = retBanco.Cod,
                            CodFinanceiroTitulos = ConversorHelper.Int(titulos["CodTitulo"].ToString()),
                            CodigoBarras = string.IsNullOrWhiteSpace(ConversorHelper.String(titulos["CodigoBarras"])) ? null : titulos["CodigoBarras"].ToString(),
                            Data = DateTime.Now,
                            Ocorrencia = @"Remessa de cobrança gerada via rotina automática e enviada para Finnet. " + arquivo.Nome,
                            Editar = false
                        }, false);

                        // Marks the title as sent and ties it to this bank. The values are
                        // formatted into the SQL text from the bank code and the row's CodTitulo.
                        consultas.Add(string.Format(@" UPDATE TAB_FinanceiroTitulos SET EnviadoBanco = 1, CodBancos = {0} WHERE Cod = {1} ", retBanco.Cod, titulos["CodTitulo"]));
                    }

                    // The sequence column name comes from the generated file, and it receives the
                    // number computed above.
                    consultas.Add(string.Format(@" UPDATE TAB_Bancos SET {0} = {1} WHERE Cod = {2} ", arquivo.CampoBancoAtualizarSequencial, sequencialArquivo, retBanco.Cod));
                    var ret = _db.VariasEtapasSQLNew(consultas);

                    // The batch reports errors through a returned string. An audit entry is
                    // written only when that string has no "Erro:"; otherwise the method ends
                    // silently.
                    if (!ret.Contains("Erro:"))
                        new Auditoria(_db).Gravar(Auditoria.Acao.Incluiu, "Gerou arquivo para banco via rotina automática e enviou para Finnet [" + retBanco.Descricao + "]", "Arquivo", "", GetType().Name, true);
                }
                catch (RegraDeNegocioException)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Builds a payment remittance for one Finnet bank. It loads the payable titles for all
        /// linked companies from the base date, stamps today as their payment date, and generates a
        /// Finnet-type file. After sending, it records occurrences and updates titles and the
        /// payment sequence in one batch. Nothing happens when no titles are found.
        /// </summary>
        private void GerarRemessaPagamentos(TAB_Bancos tabBancos, List<int> codEmpresas, DateTime dataBase)
        {
            var consultas = new List<string>();
            var sequencialArquivo = 0;
            RegrasDeNegocio.Financeiro.Pagamentos.ConsultarTitulos consultarTitulos = new RegrasDeNegocio.Financeiro.Pagamentos.ConsultarTitulos(_db);
            RegrasDeNegocio.Financeiro.Pagamentos.Remessas.Remessas remessas = new RegrasDeNegocio.Financeiro.Pagamentos.Remessas.Remessas(_db);

            MV_Banco retBanco = new PesquisarBancos(_db).RetornaEntidadeBancos(tabBancos);

            var titulos = consultarTitulos.CarregarDados(new FiltrosTitulos()
            {
                CodBancos = retBanco.Cod,
                CodEmpresas = codEmpresas,
                DataInicial = dataBase,
                RotinasAutomaticas = true
            }).ToList();

            if (titulos.Count > 0)
            {
                // Every selected title gets today's date as its payment date before the file is
                // generated, so the file carries that date.
                titulos.ForEach(x => x.DataPagamento = DateTime.Now.Date);

                // Next payment file number is the stored payment sequence plus one, for example 7
                // becomes 8. It is saved to SequenciaArquivoPagamento in the batch below.
                sequencialArquivo = ConversorHelper.Int(retBanco.SequenciaArquivoPagamento) + 1;
                MV_Arquivo arquivo = remessas.Gerar(new MV_RemessaPagamento
                {
                    Banco = retBanco,
                    GerarRemessaNovoFormato = true,
                    RotinasAutomaticas = true,
                    SequenciaArquivo = sequencialArquivo,
                    TipoArquivo = TipoArquivo.Finnet,
                    Titulos = titulos
                });

                // The payment sequence on the bank model is advanced by one before the model is
                // handed to Enviar.
                retBanco.IntermediadorPagamentoSequencialPagamentos += 1;

                new EnviarArquivos(_db).Enviar(retBanco, arquivo);

                try
                {
                    GravarFinanceiroOcorrencias _GOF = new GravarFinanceiroOcorrencias(_db);
                    foreach (MV_ConsultaTitulos titulo in titulos)
                    {
                        _GOF.Gravar(new MV_FinanceiroOcorrencias()
                        {
                            CodBancos = retBanco.Cod,
                            CodFinanceiroTitulos = titulo.CodFinanceiroTitulos,
                            CodigoBarras = titulo.CodigoBarras,
                            Data = DateTime.Now,
                            Ocorrencia = @"Remessa de pagamento gerada via rotina automática e enviada para Finnet. " + arquivo.Nome,
                            Editar = false
                        }, false);

                        // Same per-title marking as in collection remittances. These statements
                        // end with semicolons because the batch holds several of them.
                        consultas.Add(string.Format(@" UPDATE TAB_FinanceiroTitulos SET EnviadoBanco = 1, CodBancos = {0} WHERE Cod = {1}; ", retBanco.Cod, titulo.CodFinanceiroTitulos));
                    }
                    consultas.Add(string.Format(@" UPDATE TAB_Bancos SET SequenciaArquivoPagamento = {0} WHERE Cod = {1}; ", sequencialArquivo, retBanco.Cod));
                    var ret = _db.VariasEtapasSQLNew(consultas);

                    // An audit entry is written only when the batch result contains no "Erro:".
                    if (!ret.Contains("Erro:"))
                        new Auditoria(_db).Gravar(Auditoria.Acao.Incluiu, "Gerou arquivo para banco via rotina automática e enviou para Finnet [" + retBanco.Descricao + "]", "Arquivo", "", GetType().Name, true);
                }
                catch (RegraDeNegocioException)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Downloads collection return files from the Finnet mailboxes of the given banks. Each
        /// file is matched to a bank by the account text in its name, imported into
        /// titulosRetornos, and its receipt confirmed. Files that match no bank are neither
        /// imported nor confirmed. Per-file business errors are reported, and the loop continues
        /// with the next file.
        /// </summary>
        private void CarregarRetornosCobrancasFinnet(ref List<MV_Titulos> titulosRetornos, List<TAB_Bancos> bancos, TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos)
        {
            string contaBancoArquivo;
            MV_Filtros filtros;
            TAB_Bancos tabBanco = null;
            Configuracao config;
            // All files are downloaded to the temp folder first. The loop below then works on the
            // saved names.
            var arquivosDownload = RetornaArquivosRetornosFinnet(bancos, tabRotinasAutomaticasIntegracaoRemessasRetornos.FinalidadeIntegracao);

            foreach (var arquivoDownload in arquivosDownload)
            {
                // A fresh config per file means the confirmation in the catch uses only fields set
                // for this file. If the failure came before the bank match, those fields are still
                // empty.
                config = new Configuracao();
                try
                {
                    // The third underscore-separated part of the name is taken as the account
                    // text; for example a_b_0012345_c.ret gives 0012345. A name with fewer than
                    // three parts throws IndexOutOfRangeException. That exception is not caught
                    // here, so it ends the whole routine.
                    contaBancoArquivo = arquivoDownload.Split('_')[2];
                    // First Finnet bank whose account naming, Safra account (with or without
                    // digit) or regular account (with or without digit) appears in that text. For
                    // example, Conta 1234 with DigitoConta 5 matches 0012345 through 12345.
                    tabBanco = bancos
                        .Where(x => x.IntermediadorPagamento == TipoDeIntermediadorPagamento.Finnet &&
                            (!string.IsNullOrWhiteSpace(x.IntermediadorPagamentoContaCedenteNomenclatura) && contaBancoArquivo.Contains(x.IntermediadorPagamentoContaCedenteNomenclatura) ||
                             !string.IsNullOrWhiteSpace(x.SafraConta + x.SafraDigitoConta) && (contaBancoArquivo.Contains(x.SafraConta + x.SafraDigitoConta) || contaBancoArquivo.Contains(x.SafraConta)) ||
                             !string.IsNullOrWhiteSpace(x.Conta + x.DigitoConta) && (contaBancoArquivo.Contains(x.Conta + x.DigitoConta) || contaBancoArquivo.Contains(x.Conta)))
                        ).FirstOrDefault();

                    if (tabBanco != null)
                    {
                        config.UrlComunicacao = tabBanco.IntermediadorPagamentoUrl;
                        config.Usuario = tabBanco.IntermediadorPagamentoUsuario;
                        config.Senha = tabBanco.IntermediadorPagamentoSenha;
                        config.CaixaPostal = tabBanco.IntermediadorPagamentoCaixaPostal;
                        config.NomeArquivo = arquivoDownload;
                        filtros = new MV_Filtros
                        {
                            TipoComunicacao = TipoComunicacao.ArquivoCNAB,
                            NomeArquivo = arquivoDownload,
                            DiretorioArquivo = Path.Combine(HttpContext.Current.Request.MapPath("~/Arquivos/Temp/Finnet/"), arquivoDownload),
                            TAB_Bancos = tabBanco,
                            NumeroBancoArquivo = tabBanco.NumeroBanco.GetValueOrDefault(),
                            UpdatePanel = new UpdatePanel(),
                            IDGuid = Guid.NewGuid(),
                            TipoImportacao = RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados.TipoImportacao.RotinasAutomaticasFinnet,
                            DescricaoRorinaAutomatica = string.Format("{0}-{1}", tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod, tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao),
                        };
                        new RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Retornos(filtros, _db).CarregarRetornosBoletos(ref titulosRetornos);

                        try
                        {
                            // Receipt is confirmed only after a successful import. A confirmation
                            // failure is reported, but the titles already loaded stay in the list.
                            new Finnet(config).ConfirmarArquivos();
                            new Auditoria(_db).Gravar(Auditoria.Acao.ReceberArquivo, $"Confirmou recebimento do arquivo [{arquivoDownload}] via rotina automática de integração com a Finnet [{tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod}-{tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao}].", "Arquivo", tabBanco?.Cod.ToString() ?? arquivoDownload, "", true);
                        }
                        catch (RegraDeNegocioException rnex)
                        {
                            TratarFalhaExecucaoRotinaAutomatica(rnex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                        }
                    }
                }
                catch (RegraDeNegocioException rex)
                {
                    // A unique-constraint message for collection returns means the file was
                    // imported before, so receipt is still confirmed and audited instead of
                    // reporting a failure.
                    if (rex.Message.ToLower().Contains("uq_tab_financeirotituloscobrancasretornos"))
                    {
                        try
                        {
                            new Finnet(config).ConfirmarArquivos();
                            new Auditoria(_db).Gravar(Auditoria.Acao.ReceberArquivo, $"Confirmou recebimento do arquivo [{arquivoDownload}] via rotina automática de integração com a Finnet [{tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod}-{tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao}].", "Arquivo", tabBanco?.Cod.ToString() ?? arquivoDownload, "", true);
                        }
                        catch (RegraDeNegocioException rnex)
                        {
                            TratarFalhaExecucaoRotinaAutomatica(rnex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                        }
                    }
                    else
                    {
                        TratarFalhaExecucaoRotinaAutomatica(rex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                    }
                }
            }
        }

        /// <summary>
        /// Same flow as CarregarRetornosCobrancasFinnet, for payment return files. The import goes
        /// through the payments return loader into Retorno records, and the already-imported check
        /// uses the payments return constraint name.
        /// </summary>
        private void CarregarRetornosPagamentosFinnet(ref List<Retorno> titulosPagamentosRetornos, List<TAB_Bancos> bancos, TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos)
        {
            string contaBancoArquivo;
            MV_Filtros filtros;
            TAB_Bancos tabBanco = null;
            Configuracao config;
            var arquivosDownload = RetornaArquivosRetornosFinnet(bancos, tabRotinasAutomaticasIntegracaoRemessasRetornos.FinalidadeIntegracao);

            foreach (var arquivoDownload in arquivosDownload)
            {
                config = new Configuracao();
                try
                {
                    contaBancoArquivo = arquivoDownload.Split('_')[2];
                    // Unlike the collection matcher, Safra and regular accounts match here only
                    // when the digit is included; the account without its digit is not tried.
                    tabBanco = bancos
                                .Where(x => x.IntermediadorPagamento == TipoDeIntermediadorPagamento.Finnet &&
                                       (!string.IsNullOrWhiteSpace(x.IntermediadorPagamentoContaCedenteNomenclatura) && contaBancoArquivo.Contains(x.IntermediadorPagamentoContaCedenteNomenclatura) ||
                                        !string.IsNullOrWhiteSpace(x.SafraConta + x.SafraDigitoConta) && contaBancoArquivo.Contains(x.SafraConta + x.SafraDigitoConta) ||
                                        !string.IsNullOrWhiteSpace(x.Conta + x.DigitoConta) && contaBancoArquivo.Contains(x.Conta + x.DigitoConta))
                                ).FirstOrDefault();

                    if (tabBanco != null)
                    {
                        config.UrlComunicacao = tabBanco.IntermediadorPagamentoUrl;
                        config.Usuario = tabBanco.IntermediadorPagamentoUsuario;
                        config.Senha = tabBanco.IntermediadorPagamentoSenha;
                        config.CaixaPostal = tabBanco.IntermediadorPagamentoCaixaPostal;
                        config.NomeArquivo = arquivoDownload;
                        filtros = new MV_Filtros
                        {
                            TipoComunicacao = TipoComunicacao.ArquivoCNAB,
                            NomeArquivo = arquivoDownload,
                            DiretorioArquivo = Path.Combine(HttpContext.Current.Request.MapPath("~/Arquivos/Temp/Finnet/"), arquivoDownload),
                            TAB_Bancos = tabBanco,
                            NumeroBancoArquivo = tabBanco.NumeroBanco.GetValueOrDefault(),
                            UpdatePanel = new UpdatePanel(),
                            IDGuid = Guid.NewGuid(),
                            TipoImportacao = RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados.TipoImportacao.RotinasAutomaticasFinnet,
                            DescricaoRorinaAutomatica = string.Format("{0}-{1}", tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod, tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao),
                        };
                        // Appends the parsed payment returns to titulosPagamentosRetornos by ref.
                        new RegrasDeNegocio.Financeiro.Pagamentos.Retornos.Retornos(filtros, _db).CarregarArquivoNovoFormato(ref titulosPagamentosRetornos);

                        try
                        {
                            new Finnet(config).ConfirmarArquivos();
                            new Auditoria(_db).Gravar(Auditoria.Acao.ReceberArquivo, $"Confirmou recebimento do arquivo [{arquivoDownload}] via rotina automática de integração com a Finnet [{tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod}-{tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao}].", "Arquivo", tabBanco?.Cod.ToString() ?? arquivoDownload, "", true);
                        }
                        catch (RegraDeNegocioException rnex)
                        {
                            TratarFalhaExecucaoRotinaAutomatica(rnex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                        }
                    }
                }
                catch (RegraDeNegocioException rex)
                {
                    // Duplicate payment returns are treated as already imported; their receipt is
                    // confirmed rather than reported.
                    if (rex.Message.ToLower().Contains("uq_tab_financeirotitulospagamentosretornos"))
                    {
                        try
                        {
                            new Finnet(config).ConfirmarArquivos();
                            new Auditoria(_db).Gravar(Auditoria.Acao.ReceberArquivo, $"Confirmou recebimento do arquivo [{arquivoDownload}] via rotina automática de integração com a Finnet [{tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod}-{tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao}].", "Arquivo", tabBanco?.Cod.ToString() ?? arquivoDownload, "", true);
                        }
                        catch (RegraDeNegocioException rnex)
                        {
                            TratarFalhaExecucaoRotinaAutomatica(rnex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                        }
                    }
                    else
                    {
                        TratarFalhaExecucaoRotinaAutomatica(rex.Message, tabRotinasAutomaticasIntegracaoRemessasRetornos);
                    }
                }
            }
        }

        /// <summary>
        /// Lists and downloads return files from Finnet for the given banks and returns the saved
        /// file names. Banks without a URL are skipped. Banks with the same trimmed URL, user,
        /// password and mailbox share one configuration, so each mailbox is read once. Names are
        /// filtered by purpose, and the result has duplicates removed.
        /// </summary>
        private List<string> RetornaArquivosRetornosFinnet(List<TAB_Bancos> bancos, RotinasAutomaticasFinalidadeIntegracao finalidadeIntegracao)
        {
            var result = new List<string>();
            var resultTemp = new List<string>();
            var configuracoes = bancos.Where(banc => !string.IsNullOrWhiteSpace(banc.IntermediadorPagamentoUrl)).GroupBy(
                banc =>
                    new
                    {
                        IntermediadorPagamentoUrl = banc.IntermediadorPagamentoUrl.Trim().EndsWith("/") ? banc.IntermediadorPagamentoUrl.Trim() : banc.IntermediadorPagamentoUrl.Trim() + "/",
                        IntermediadorPagamentoUsuario = banc.IntermediadorPagamentoUsuario.Trim(),
                        IntermediadorPagamentoSenha = banc.IntermediadorPagamentoSenha.Trim(),
                        IntermediadorPagamentoCaixaPostal = banc.IntermediadorPagamentoCaixaPostal.Trim()
                    }).Select(
                        g => new Configuracao
                        {
                            UrlComunicacao = g.Key.IntermediadorPagamentoUrl,
                            Usuario = g.Key.IntermediadorPagamentoUsuario,
                            Senha = g.Key.IntermediadorPagamentoSenha,
                            CaixaPostal = g.Key.IntermediadorPagamentoCaixaPostal
                        }).ToList();

            foreach (Configuracao configuracao in configuracoes)
            {
                // NomeArquivo is cleared so the listing call is not tied to a single file.
                configuracao.NomeArquivo = null;

                Finnet finnet = new Finnet(configuracao);
                // Result is replaced for each mailbox; files from all mailboxes build up in
                // resultTemp instead.
                result = finnet.ListaArquivos();
                if (finalidadeIntegracao == RotinasAutomaticasFinalidadeIntegracao.Cobranca)
                    result = result.Where(x => x.ToLower().StartsWith("cob") && x.ToLower().Contains(".ret")).ToList();
                else if (finalidadeIntegracao == RotinasAutomaticasFinalidadeIntegracao.Pagamentos)
                    result = result.Where(x => x.ToLower().StartsWith("pgf") && x.ToLower().Contains(".ret")).ToList();

                foreach (var arquivo in result)
                {
                    configuracao.NomeArquivo = arquivo;
                    // A new Finnet client is created per file so that it carries that file's name
                    // from the shared configuration.
                    finnet = new Finnet(configuracao);
                    string arquivoDownload = finnet.ReceberArquivos();

                    // The downloaded content is saved under the temp Finnet folder, and the name
                    // returned by SalvarArquivo is what the callers later use to build the path.
                    string nomeArquivo = ArquivosHelper.SalvarArquivo(arquivoDownload, "~/Arquivos/Temp/Finnet/", arquivo, string.Empty);

                    resultTemp.Add(nomeArquivo);
                }
            }

            return resultTemp.Distinct().ToList();
        }

        /// <summary>
        /// Settles collection titles imported in this run. It gathers open boletos and postable
        /// fees for the given banks and sends them in one JSON request to the routine's configured
        /// API with its bearer token. A reply containing "Erro: " becomes a business exception.
        /// Nothing is sent when no endpoint row exists or nothing qualifies.
        /// </summary>
        private void BaixarTitulosCobrancas(List<TAB_Bancos> bancos, List<MV_Titulos> titulosRetornos, TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos)
        {
            // Takes the first routine row joined to its API token; a routine without a matching
            // token row is not considered.
            var rotinaAutomaticaEndPoint = (from rot in _db.TAB_RotinasAutomaticas
                                            join tok in _db.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                            select new { rot.UrlComunicacao, tok.Token })
                                            .FirstOrDefault();
            if (rotinaAutomaticaEndPoint != null)
            {
                var metodo = "api/Financeiro/BaixarCobrancasRetornos";
                var json = string.Empty;

                TAB_Bancos banco;
                MV_Filtros mvFilteros;
                var baixarTitulosRotinasAutomaticas = new MV_TitulosBaixarRotinasAutomaticas();
                baixarTitulosRotinasAutomaticas.TitulosBaixar = new List<MV_TitulosBaixar>();
                baixarTitulosRotinasAutomaticas.OcorrenciaBaixaTitulo = $"Liquidado via Rotina Automática [{tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod} - {tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao}]";

                // GUIDs assigned during import limit both queries below to titles brought in by
                // this execution.
                var idsGuids = titulosRetornos.Select(x => x.IDGuid.ToString()).ToList();

                mvFilteros = new MV_Filtros() { RotinaAutomatica = true, TipoPainelRetornos = TipoPainelRetornos.Boletos, IDsGuids = idsGuids };
                var titulos = new RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos.ConsultarTitulos(mvFilteros, _db).CarregarDadosBoletos();

                foreach (var titulo in titulos)
                {
                    // A title whose bank is not in this routine's bank list is skipped.
                    banco = bancos.Where(x => x.Cod == titulo.CodBancos).FirstOrDefault();
                    if (banco != null)
                    {
                        // Only titles whose status is exactly Aberto are settled. Titles in any
                        // other status are left untouched.
                        if (titulo.Status == "Aberto")
                        {
                            baixarTitulosRotinasAutomaticas.TitulosBaixar.Add(new MV_TitulosBaixar
                            {
                                CodFinanceiroTitulos = titulo.CodFinanceiroTitulos,
                                ValorPago = titulo.ValorPago,
                                ValorTarifa = titulo.ValorTarifa,
                                CodPlanoContasVariacaoPositiva = titulo.CodPlanoContasVariacaoPositiva,
                                NumeroTitulo = titulo.Numero,
                                NossoNumero = titulo.NossoNumero,
                                TaxaBancaria = titulo.TaxaBancaria,
                                Saldo = titulo.Saldo,
                                DataPagamento = titulo.DataCredito?.ToString("dd/MM/yyyy"),
                                DataPagamentoBoleto = titulo.DataPagamentoBoleto?.ToString("dd/MM/yyyy"),
                                DataTarifa = titulo.DataTarifa?.ToString("dd/MM/yyyy"),
                                IntermediadorPagamentoIDTransacao = titulo.IntermediadorPagamentoIDTransacao,
                                TipoRetorno = titulo.TipoRetorno,
                                CodClientes = titulo.CodClientes.GetValueOrDefault(),
                                Cliente = titulo.Cliente,
                                CodBancosLiquidacao = banco.CodBancosLiquidacaoRetornos.HasValue ? banco.CodBancosLiquidacaoRetornos.GetValueOrDefault() : banco.Cod,
                                Baixa = true,
                            });
                        }
                    }
                }

                // A second query over the same GUIDs loads fee entries, which are added to the
                // same request flagged as Tarifa.
                mvFilteros = new MV_Filtros() { RotinaAutomatica = true, TipoPainelRetornos = TipoPainelRetornos.Tarifas, IDsGuids = idsGuids };
                var tarifas = new RegrasDeNegocio.Financeiro.Cobrancas.Retornos.Titulos.ConsultarTitulos(mvFilteros, _db).CarregarDadosTarifas();
                foreach (var tarifa in tarifas)
                {
                    banco = bancos.Where(x => x.Cod == tarifa.CodBancos).FirstOrDefault();
                    if (banco != null)
                    {
                        // Only fees marked PermiteLancar are sent.
                        if (tarifa.PermiteLancar)
                        {
                            baixarTitulosRotinasAutomaticas.TitulosBaixar.Add(new MV_TitulosBaixar
                            {
                                CodFinanceiroTitulos = tarifa.CodFinanceiroTitulos,
                                NumeroTitulo = tarifa.Numero,
                                NossoNumero = tarifa.NossoNumero,
                                CodClientes = tarifa.CodClientes.GetValueOrDefault(),
                                DataTarifa = tarifa.DataTarifa?.ToString("dd/MM/yyyy"),
                                ValorTarifa = tarifa.ValorTarifa,
                                CodBancosLiquidacao = banco.CodBancosLiquidacaoRetornos.HasValue ? banco.CodBancosLiquidacaoRetornos.GetValueOrDefault() : banco.Cod,
                                Tarifa = true,
                            });
                        }
                    }
                }

                // One combined request carries both settlements and fees, and only when at least
                // one entry exists.
                if (baixarTitulosRotinasAutomaticas.TitulosBaixar.Any())
                {
                    json = JsonHelper.SerializeObject(baixarTitulosRotinasAutomaticas);
                    string requestResult = new Comunicacao(rotinaAutomaticaEndPoint.UrlComunicacao, metodo).asTimeOut(3600).asAuthenticationHeaderBaerer(rotinaAutomaticaEndPoint.Token).PostJsonAsync(json);
                    var retornoApi = JsonHelper.DeserializeObject<RetornoApi>(requestResult);
                    if (retornoApi != null)
                        if (retornoApi.Objeto.ToString().Contains("Erro: "))
                            throw new RegraDeNegocioException(retornoApi.Objeto.ToString());
                }
            }
        }

        /// <summary>
        /// Settles payment titles from the imported Finnet returns. The same endpoint lookup and
        /// JSON post as BaixarTitulosCobrancas are used, against the payments route.
        /// </summary>
        private void BaixarTitulosPagamentos(List<TAB_Bancos> bancos, List<Retorno> retornos, TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos)
        {
            var rotinaAutomaticaEndPoint = (from rot in _db.TAB_RotinasAutomaticas
                                            join tok in _db.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                            select new { rot.UrlComunicacao, tok.Token })
                                           .FirstOrDefault();
            if (rotinaAutomaticaEndPoint != null)
            {
                var metodo = "api/Financeiro/BaixarPagamentosRetornos";
                var json = string.Empty;

                TAB_Bancos banco;
                var baixarTitulosRotinasAutomaticas = new MV_TitulosBaixarRotinasAutomaticas();
                baixarTitulosRotinasAutomaticas.TitulosBaixar = new List<MV_TitulosBaixar>();
                baixarTitulosRotinasAutomaticas.OcorrenciaBaixaTitulo = $"Liquidado via Rotina Automática [{tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod} - {tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao}]";

                // Each return is joined to its bank, title and client (the supplier). Returns
                // missing any of these drop out. The saldo is value minus amount paid, for example
                // 1000 minus 400 gives 600, and it is 0 when either is null. The number is formed
                // as Numero-Sequencia.
                var titulos = retornos
                    .Join(_db.TAB_Bancos, r => r.CodBancos, banc => banc.Cod, (r, banc) => new { r, banc })
                    .Join(_db.TAB_FinanceiroTitulos, a => a.r.CodFinanceiroTitulos, tit => tit.Cod, (a, tit) => new { a, tit })
                    .Join(_db.TAB_Clientes, a => a.tit.CodClientes, cli => (int?)cli.Cod, (a, cli) => new MV_TitulosRetorno
                    {
                        CodBancos = a.a.r.CodBancos,
                        CodFinanceiroTitulos = a.tit.Cod,
                        Fornecedor = cli.Descricao,
                        Numero = a.tit.Numero + "-" + a.tit.Sequencia,
                        ValorSaldo = (a.tit.Valor - a.tit.ValorPago).GetValueOrDefault(0),
                        ValorPago = a.tit.ValorPago.GetValueOrDefault(0),
                        DataPagamento = a.a.r.DataPagamento,
                        NumeroBanco = a.a.banc.NumeroBanco.GetValueOrDefault(),
                        OcorrenciaCodigoMotivo = a.a.r.OcorrenciaCodigoMotivo,
                    }).ToList();

                foreach (MV_TitulosRetorno titulo in titulos)
                {
                    // Titles whose bank is not in this routine's Finnet list are skipped.
                    banco = bancos.Where(x => x.Cod == titulo.CodBancos).FirstOrDefault();
                    if (banco != null)
                    {
                        // Only titles with status Aberto are settled, each carrying the return's
                        // payment date as dd/MM/yyyy.
                        if (titulo.Status == "Aberto")
                        {
                            baixarTitulosRotinasAutomaticas.TitulosBaixar.Add(new MV_TitulosBaixar
                            {
                                CodFinanceiroTitulos = titulo.CodFinanceiroTitulos,
                                Saldo = titulo.ValorSaldo,
                                ValorPago = titulo.ValorPago,
                                DataPagamento = titulo.DataPagamento.ToString("dd/MM/yyyy"),
                                Fornecedor = titulo.Fornecedor,
                                NumeroTitulo = titulo.Numero,
                                CodBancosLiquidacao = banco.CodBancosLiquidacaoRetornos.HasValue ? banco.CodBancosLiquidacaoRetornos.GetValueOrDefault() : banco.Cod,
                            });
                        }
                    }
                }

                if (baixarTitulosRotinasAutomaticas.TitulosBaixar.Any())
                {
                    json = JsonHelper.SerializeObject(baixarTitulosRotinasAutomaticas);
                    string requestResult = new Comunicacao(rotinaAutomaticaEndPoint.UrlComunicacao, metodo).asTimeOut(3600).asAuthenticationHeaderBaerer(rotinaAutomaticaEndPoint.Token).PostJsonAsync(json);
                    var retornoApi = JsonHelper.DeserializeObject<RetornoApi>(requestResult);
                    if (retornoApi != null)
                        if (retornoApi.Objeto.ToString().Contains("Erro: "))
                            throw new RegraDeNegocioException(retornoApi.Objeto.ToString());
                }
            }
        }

        /// <summary>
        /// Builds a failure notice from the routine's notification settings: whether to suppress
        /// it, whether to send a message or email, the target user and email. The error text passed
        /// in becomes the notice body. It then hands the notice to TratarFalhaRotinasAutomaticas.
        /// </summary>
        private void TratarFalhaExecucaoRotinaAutomatica(string erro, TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos)
        {
            var mvAvisoFalhaRnEmail = new MV_AvisoFalha
            {
                AssuntoAvisoFalha = "Aviso de falha na integração de remessas/retornos",
                RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.IntegracaoRemessasRetornos,
                ErroFalhaExecucaoRotinasAutomaticas = erro,
                NaoEnviarAvisoFalha = tabRotinasAutomaticasIntegracaoRemessasRetornos.NaoEnviarAvisoFalha,
                EnviarMensagemFalha = tabRotinasAutomaticasIntegracaoRemessasRetornos.EnviarMensagemFalha,
                EnviarEmailFalha = tabRotinasAutomaticasIntegracaoRemessasRetornos.EnviarEmailFalha,
                CodUsuariosMensagemFalha = ConversorHelper.Int(tabRotinasAutomaticasIntegracaoRemessasRetornos.CodUsuariosMensagemFalha),
                EmailFalha = tabRotinasAutomaticasIntegracaoRemessasRetornos.EmailFalha,
                CodEmpresa = ConversorHelper.Int(tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.Select(x => x.CodEmpresas).FirstOrDefault()),
            };
            var rotRn = new TratarFalhaRotinasAutomaticas(_db);
            rotRn.TratarFalha(mvAvisoFalhaRnEmail);
        }

        #endregion Métodos
    }
}

/*
 * Runs the automatic financial alert routine as a POST endpoint. It checks the call, loads one
 * alert configuration, gathers the matching financial titles and hands them to one of three
 * channels. E-mail queues one message per client and company for later sending. WhatsApp sends
 * template messages with a merged PDF built from boletos, invoice files and delivery-order
 * reports. SMS goes straight to the provider. Every helper uses the `_db` context that `Post`
 * creates, so none of them works before `Post` has set it. Message texts come from the configured
 * template, where bracketed tags are replaced with company, client and per-title values.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Email;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Hangfire;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Net.Http;
using System.Web;
using System.Web.Http;
using System.Web.UI;
using System.IO;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.DePara;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.Relatorios.OrdemEntrega;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCobranca.Entidades;
using Email = Jalritor.ERP.Dominio.RegrasDeNegocio.Email.Email;
using MV_EnvioEmail = Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail.Entidades.MV_EnvioEmail;
using TipoProvedor = Jalritor.Util.TipoProvedor;
using TipoDeAmbiente = Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeAmbiente;
using TipoDeProvedor = Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeProvedor;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public partial class RotinasAutomaticasAlertaFinanceiroController : ApiController
    {
        /// <summary>
        /// Database context shared by every helper in the class. It is created inside `Post`, so
        /// calling a helper without going through `Post` finds it null.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Gets a fresh Guid each time a controller instance is built.
        /// </summary>
        private Guid _idLog = Guid.NewGuid();
        private bool _gravarLog = false;

        /// <summary>
        /// Entry point. It answers 200 when there is nothing to do or when the work is dispatched.
        /// Any exception turns into a 500, and only exceptions outside the business-rule type are
        /// written to the routine log.
        /// </summary>
        [HttpPost]
        [Route("RotinasAutomaticas/AlertaFinanceiro")]
        public IHttpActionResult Post([FromBody] MV_AlertaFinanceiro mv_AlertaFinanceiro)
        {
            try
            {
                // The request is validated for the RotinasAutomaticas API type before any data
                // access or database context exists.
                ValidaRequisicaoApi validaRequisicaoApi = new ValidaRequisicaoApi();
                validaRequisicaoApi.Validar(Request, TipoAPI.RotinasAutomaticas);

                // A new context is opened for each request and stored in the field, so all later
                // helpers read and write through it.
                _db = new DataBaseEntities(true);
              
                // `Find` looks up the configuration by primary key. When no row has that code it
                // returns null, and the next line throws; that exception lands in the general
                // catch and is logged.
                TAB_RotinasAutomaticasAlertaFinanceiro configuracaoAlertaFinanceiro = _db.TAB_RotinasAutomaticasAlertaFinanceiro.Find(mv_AlertaFinanceiro.CodRotinasAutomaticasAlertaFinanceiro);

                // An SMS configuration whose provider is set to not be used ends here with 200 and
                // nothing sent. The null-conditional lets a configuration without a provider row
                // fall through to the normal path.
                if (configuracaoAlertaFinanceiro.FormaEnvio == FormaEnvioAlertaFinanceiro.SMS && configuracaoAlertaFinanceiro.TAB_ConfiguradorProvedores?.TipoAmbiente == TipoAmbienteProvedor.NaoUtiliza)
                    return Ok();

                // The company codes sent in the body go along with the configuration when the
                // titles are loaded.
                var titulosClientes = CarregaListaTitulosEmpresas(configuracaoAlertaFinanceiro, mv_AlertaFinanceiro.CodEmpresasConfiguracoes);

                // With no matching titles, no channel is touched and the call still returns 200.
                if (titulosClientes.Count > 0)
                    GravarTarefaAlertaFinanceiro(configuracaoAlertaFinanceiro, titulosClientes);

                return Ok();
            }
            catch (RegraDeNegocioException erro)
            {
                // Business-rule failures return 500 without going through the log write below.
                return InternalServerError(erro);
            }
            catch (Exception erro)
            {
                // The log write is attempted in its own try. If logging fails with a business-rule
                // exception, it is ignored so the original error is still the one returned. Any
                // other exception from logging escapes this handler.
                try
                {
                    GravarRotinasAutomaticasLog gravarLog = new GravarRotinasAutomaticasLog(_db);
                    // The log entry records the routine, the current local time and the error
                    // message only.
                    gravarLog.Gravar(new MV_RotinasAutomaticasLog { Rotina = RotinaRotinasAutomaticas.AlertaFinanceiro, Data = DateTime.Now, Descricao = erro.Message }, true);
                }
                catch (RegraDeNegocioException) {}

                return InternalServerError(erro);
            }
        }

        /// <summary>
        /// Chooses the channel from `FormaEnvio`. A value outside Email, SMS and WPP matches no
        /// case, so nothing is sent and no error is raised.
        /// </summary>
        private void GravarTarefaAlertaFinanceiro(TAB_RotinasAutomaticasAlertaFinanceiro configuracao, List<MV_FinanceiroTitulos> titulos)
        {
            // Email and WPP go through per-client and per-company grouping. SMS groups by phone
            // number instead.
            switch (configuracao.FormaEnvio)
            {
                case FormaEnvioAlertaFinanceiro.Email:
                    GravarTarefaEnvioEmail(configuracao, titulos);
                    break;
                case FormaEnvioAlertaFinanceiro.SMS:
                    EnviarAlertaFinanceiroSms(configuracao, titulos);
                    break;
                case FormaEnvioAlertaFinanceiro.WPP:
                    GravarTarefaEnvioWhatsapp(configuracao, titulos);
                    break;
            }
        }

        /// <summary>
        /// Replaces every occurrence of `tag` in the caller's string through `ref`.
        /// `string.Replace` treats a null `valor` as removal, so a null field makes the tag
        /// disappear from the text.
        /// </summary>
        private void TrocarTag(ref string texto, string tag, string valor)
        {
            texto = texto.Replace(tag, valor);
        }

        /// <summary>
        /// Collects several values under one tag, keeping insertion order and repeats. For example,
        /// adding "101" then "101" under "[numero_titulo]" leaves both entries.
        /// </summary>
        private void AdicionarTagDicionario(Dictionary<string, List<string>> dicionario, string tag, string valor)
        {
            if (!dicionario.ContainsKey(tag))
            {
                dicionario[tag] = new List<string>();
            }
            dicionario[tag].Add(valor);
        }

        /// <summary>
        /// Sends one WhatsApp template message per title to each eligible client phone. Attachments
        /// are loaded once per client and company group, and the ones belonging to each title are
        /// merged into a single PDF.
        /// </summary>
        private void GravarTarefaEnvioWhatsapp(TAB_RotinasAutomaticasAlertaFinanceiro configuracao, List<MV_FinanceiroTitulos> titulos)
        {
            // Without a template code, either null or 0, the method returns silently and sends
            // nothing.
            int codTemplate = configuracao.CodTemplatesMensagens ?? 0;

            if (codTemplate == 0)
                return;

            // The same silent return applies when no provider configuration is linked.
            int codConfigurador = configuracao.CodConfiguradorProvedores ?? 0;

            if (codConfigurador == 0)
                return;

            PesquisarTemplate pesquisarTemplate = new PesquisarTemplate(_db);

            // Supplies the template name, its example text and the codes passed to the WhatsApp
            // parameters below.
            MV_TemplateConfigEnvioMensagem templateConfig = pesquisarTemplate.PesquisarDadosConfigEnvioMensagem(codTemplate);

            ParametrosEnvioMensagem parametrosEnvio = new ParametrosEnvioMensagem();

            ConsultarDePara depara = new ConsultarDePara(_db);
            // The mappings are ordered by template component name. The components built later
            // follow that order, which keeps each component aligned with its slot in the template.
            IOrderedQueryable<MV_RotinasAutomaticasAlertaFinanceiroDePara> listaDePara = depara.Consultar(configuracao.Cod).OrderBy(x => x.NomeComponenteTemplate);
            // The mappings are materialised once here and reused for every title and every group.
            var listaDto = listaDePara.Select(x => new { x.ValorTag, x.NomeComponenteTemplate }).ToList();

            // This single parameter object is reused for every send. Each later iteration
            // overwrites its components, file, client and phone fields before sending.
            parametrosEnvio.ConteudoMensagem = templateConfig.Exemplo;
            parametrosEnvio.Whatsapp = new ConfiguracoesWhatsapp();
            parametrosEnvio.Whatsapp.NomeTemplate = templateConfig.Nome;
            parametrosEnvio.Whatsapp.CodTemplatesMensagens = templateConfig.CodTemplatesMensagens;
            parametrosEnvio.Whatsapp.CodConfiguradorProvedores = templateConfig.CodConfiguradorProvedores;

            // Holds files for the current group, keyed by boleto path, by "nf_" plus the note
            // code, or by "oe_" plus the note code. These keys are how each title later finds its
            // own files.
            Dictionary<string, byte[]> arquivosDownload = new Dictionary<string, byte[]>();
            List<MV_FinanceiroTitulos> titulosClientes = new List<MV_FinanceiroTitulos>();

            // Titles are split first by client and then by that client's companies. Each pair
            // becomes one group, with its own files and its own history write.
            List<int> clientes = titulos.Select(x => x.CodClientes).Distinct().ToList();
            foreach (var codClientes in clientes)
            {
                List<int> empresas = titulos.Where(x => x.CodClientes == codClientes).Select(x => x.CodEmpresas).Distinct().ToList();

                foreach (var codEmpresas in empresas)
                {
                    // All titles for the current client and company.
                    titulosClientes = titulos.Where(x => x.CodClientes == codClientes && x.CodEmpresas == codEmpresas).Select(x => x).ToList();

                    if (configuracao.EnviarBoletos)
                    {
                        string caminhoArquivo = string.Empty;
                        // Only titles without a payment intermediary use a boleto file on disk.
                        // `Distinct` stops one shared PDF from being read or added twice.
                        var boletosPasta = titulosClientes.Where(titCli => titCli.IntermediadorPagamento == TipoDeIntermediadorPagamento.NaoUtiliza).Select(titCli => titCli.ArquivoBoletoPDF).Distinct().ToList();
                        foreach (var pb in boletosPasta)
                        {
                            if (!string.IsNullOrEmpty(pb))
                            {
                                // Each ".." in the stored path becomes "~/.." before mapping to a
                                // server path. For example, "../Boletos/a.pdf" becomes
                                // "~/../Boletos/a.pdf". This relies on `HttpContext.Current`, so
                                // it needs a live web request.
                                caminhoArquivo = System.Web.HttpContext.Current.Server.MapPath(pb.Replace("..", "~/.."));
                                // Missing files are skipped without any error.
                                if (File.Exists(caminhoArquivo))
                                    arquivosDownload.Add(pb, File.ReadAllBytes(caminhoArquivo));
                            }
                        }
                    }

                    if (configuracao.EnviarNotaFiscal==true)
                    {
                        // Note codes are de-duplicated so each note is read once per group. Titles
                        // without a note carry 0, which the next check skips.
                        var notas = titulosClientes.Select(x => x.CodNotas).Distinct().ToList();

                        foreach (var codnota in notas)
                        {
                            if (codnota > 0)
                            {
                                List<AnexoEmail> emailNotas = new EmailNota(_db).RetornaAnexosEletronicosRotinasAutomaticas(codnota);

                                foreach (var nota in emailNotas)
                                {
                                    // Every attachment of one note is stored under the same "nf_"
                                    // key. `Dictionary.Add` throws `ArgumentException` when a key
                                    // repeats within the group, and nothing in this loop catches
                                    // it.
                                    arquivosDownload.Add("nf_" + codnota, File.ReadAllBytes($"{nota.Anexo}"));
                                }
                            }
                        }
                    }

                    if (configuracao.EnviarOrdemEntrega)
                    {
                        // Pairs of note and company, skipping note 0, so each delivery-order
                        // report is generated once per group.
                        var notas = titulosClientes.Where(x => x.CodNotas > 0).Select(x => new {x.CodNotas, x.CodEmpresas}).Distinct().ToList();

                        // One filter object is reused. Its fields are reset on each iteration
                        // before the report runs.
                        var filtrosOrdemEntrega = new MV_FiltrosOrdemEntrega();

                        foreach (var nota in notas)
                        {
                            filtrosOrdemEntrega.CodEmpresas = nota.CodEmpresas.ToString();
                            filtrosOrdemEntrega.CodNotas = nota.CodNotas;
                            // The delivery-order report is rendered to bytes and stored under
                            // "oe_" plus the note code.
                            arquivosDownload.Add($"oe_{filtrosOrdemEntrega.CodNotas}", new Relatorios.OrdemEntrega.OrdemEntrega(null, _db).GerarBytes(filtrosOrdemEntrega));
                        }
                    }

                    // Each title produces its own message, even when several titles share a
                    // client, so one phone can receive several messages per group.
                    foreach (var titulo in titulosClientes)
                    {
                        // Each DePara tag text becomes one template component, filled with this
                        // title's values. The client name comes from the group's first title,
                        // which is the same client for every title in the group.
                        parametrosEnvio.Whatsapp.ComponentesTemplate = listaDto.Select(x => MontaMensagemWhatsapp(configuracao, x.ValorTag, titulosClientes.FirstOrDefault().DescricaoClientes, titulo)).ToList();

                        // Phone numbers are read from the database again for every title of the
                        // group.
                        var telsClientes = RetornaTelefonesCliente(codClientes);

                        byte[] novoArquivo = null;

                        // A title with note code 0 builds "oe_0" and "nf_0", which never exist
                        // because those keys are only added for codes above 0.
                        string filtroOrdemEntrega = $"oe_{titulo.CodNotas}";
                        string filtroDanfe = $"nf_{titulo.CodNotas}";

                        // Picks this title's boleto, invoice files and delivery order from the
                        // group's files, matching on exact key equality.
                        List<byte[]> arqBytes = arquivosDownload
                                .Where(x =>
                                    x.Key.Equals(titulo.ArquivoBoletoPDF) ||
                                    x.Key.Equals(filtroDanfe) || 
                                    x.Key.Equals(filtroOrdemEntrega)
                                ).Select(y => y.Value).ToList();
                        // Several matching files are merged into one PDF. With no match,
                        // `novoArquivo` stays null.
                        if (arqBytes.Any())
                                novoArquivo = new PDFMerge(arqBytes).Marge().ToArray();

                        // The document flag follows whether a merged file exists, so a title
                        // without files gets text only. All attachments share the fixed name
                        // "Arquivos" and the PDF MIME type.
                        parametrosEnvio.Whatsapp.EnviarDocumento = novoArquivo != null;
                        parametrosEnvio.Whatsapp.Arquivo = novoArquivo;
                        parametrosEnvio.Whatsapp.NomeArquivo = "Arquivos";
                        parametrosEnvio.Whatsapp.MIMEType = "application/pdf";

                        parametrosEnvio.CodClientes = codClientes;

                        // Each phone receives the same message. The phone record code and its
                        // number are set per iteration.
                        foreach (var telCliente in telsClientes)
                        {
                            parametrosEnvio.OrigemContato = OrigemContato.ERP;
                            parametrosEnvio.CodTelefones = telCliente.Key;
                            parametrosEnvio.TelefoneDestinatario = telCliente.Value;

                            try
                            {
                                // A new sender is built for each phone, using the provider type
                                // from the configuration and its configurator code. A
                                // business-rule failure for one phone is swallowed so the
                                // remaining phones and titles still get their messages.
                                new EnvioMensagem(configuracao.TAB_ConfiguradorProvedores.TipoProvedor, new ConfiguracoesEnvioMensagem((int)configuracao.CodConfiguradorProvedores), _db).EnviarMensagem(parametrosEnvio);
                            }
                            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException) { }
                        }
                    }


                    // History is written for the whole group after all sends, including sends that
                    // failed with the swallowed exception.
                    if (Evvavex.Util.ConversorHelper.Bool(configuracao.GravarHistoricoCobrancaTitulo))
                        GravarHistoricoCobrancaTitulos(titulosClientes, configuracao.Descricao);

                    // Clearing per group keeps one group's files from matching titles in the next
                    // group.
                    arquivosDownload.Clear();
                }
            }
        }

        /// <summary>
        /// Returns the client's phones that are allowed to receive messages, keyed by phone record
        /// code, with the number as the value. An empty result means that client gets no WhatsApp
        /// message.
        /// </summary>
        private Dictionary<int, string> RetornaTelefonesCliente(int codClientes)
        {
            IQueryable<TAB_Telefones> listaTelefones = _db.TAB_Telefones.AsQueryable();

            // Only phones registered against the client table are kept. A null `EnviarSMS` counts
            // as false.
            listaTelefones = listaTelefones.Where(x =>
                x.CodCadastro == codClientes &&
                x.Tabela.Equals("TAB_Clientes") &&
                (x.EnviarSMS ?? false) == true);

            // Starting from `False` and OR-ing gives "Financeiro or Geral". Starting from `True`
            // would accept every purpose.
            var predicate = PredicateBuilder.False<TAB_Telefones>();

            predicate = predicate.Or(x => x.FinalidadeEnvioMensagem == TipoEmail.Financeiro);
            predicate = predicate.Or(x => x.FinalidadeEnvioMensagem == TipoEmail.Geral);

            // LinqKit's `Expand` is needed so the combined expression can be translated by the
            // query provider.
            listaTelefones = listaTelefones.Where(predicate.Expand());

            // Keys are the phone record codes.
            var telefones = listaTelefones.Select(x => new { x.Cod, x.Descricao }).
                ToDictionary(x => x.Cod, x => x.Descricao);

            return telefones;
        }

        /// <summary>
        /// Grava envio de email na tab_EnviarEmail.
        /// </summary>
        private void GravarTarefaEnvioEmail(TAB_RotinasAutomaticasAlertaFinanceiro configuracao, List<MV_FinanceiroTitulos> titulos)
        {
            // Collects one e-mail description per client and company pair. All of them are written
            // together in a single record at the end.
            List<MV_DadosJsonEmail> listaMvEmail = new List<MV_DadosJsonEmail>();

            List<AnexoEmail> anexoEmail = new List<AnexoEmail>();
            List<MV_FinanceiroTitulos> titulosClientes;

            // Same client-then-company grouping as the WhatsApp path.
            List<int> clientes = titulos.Select(x => x.CodClientes).Distinct().ToList();
            foreach (var codClientes in clientes)
            {
                List<int> empresas = titulos.Where(x => x.CodClientes == codClientes).Select(x => x.CodEmpresas).Distinct().ToList();

                foreach (var codEmpresas in empresas)
                {
                    // A new attachment list per group keeps each e-mail's attachments separate.
                    anexoEmail = new List<AnexoEmail>();
                    titulosClientes = new List<MV_FinanceiroTitulos>();

                    titulosClientes = titulos.Where(x => x.CodClientes == codClientes && x.CodEmpresas == codEmpresas).Select(x => x).ToList();

                    if (configuracao.EnviarBoletos)
                    {
                        string caminhoArquivo = string.Empty;
                        // As in WhatsApp, only titles without a payment intermediary attach a
                        // boleto file from disk.
                        List<string> boletosPasta = titulosClientes.Where(titCli => titCli.IntermediadorPagamento == TipoDeIntermediadorPagamento.NaoUtiliza).Select(titCli => titCli.ArquivoBoletoPDF).Distinct().ToList();
                        foreach (string pb in boletosPasta)
                        {
                            if (!string.IsNullOrEmpty(pb))
                            {
                                // Unlike WhatsApp, the mapped path is attached by reference rather
                                // than read into memory.
                                caminhoArquivo = System.Web.HttpContext.Current.Server.MapPath(pb.Replace("..", "~/.."));
                                if (File.Exists(caminhoArquivo))
                                    anexoEmail.Add(new AnexoEmail(caminhoArquivo));
                            }
                        }
                    }

                    if (configuracao.EnviarNotaFiscal == true)
                    {
                        // Note codes are not de-duplicated here. When two titles share a note,
                        // that note's attachments are added once per title.
                        List<int> notas = titulosClientes.Select(x => x.CodNotas).ToList();
                        
                        foreach (var codnota in notas)
                        {
                            if(codnota > 0)
                            {
                                List<AnexoEmail> emailNotas = new EmailNota(_db).RetornaAnexosEletronicosRotinasAutomaticas(codnota);

                                foreach (var nota in emailNotas)
                                {
                                    anexoEmail.Add(nota);
                                }
                            }
                        }
                    }

                    // Builds the recipient, subject, filled-in text and attachments from the
                    // group's titles.
                    MV_DadosJsonEmail mvEmail = MontaDadosEmailClientes(configuracao, titulosClientes, anexoEmail);

                    listaMvEmail.Add(mvEmail);
                }
            }

            // Nothing is written when no group produced an e-mail.
            if (listaMvEmail.Count > 0)
            {
                var gravarEnvioEmail = new GravarRotinasAutomaticasEnvioEmail(_db);
                // The queued record carries the configuration code and is scheduled for one minute
                // after now, formatted as hour and minute. Here the titles' history travels inside
                // each e-mail's data instead of being written immediately.
                gravarEnvioEmail.Gravar(new MV_EnvioEmail { JsonEmail = listaMvEmail, Tipo = TipoRotinasAutomaticasEnvioEmail.AlertaFinanceiro, CodigoControle = configuracao.Cod, HorarioEnvio = Evvavex.Util.FormatHelper.Hora(DateTime.Now.AddMinutes(1), Evvavex.Util.FormatHelper.FormatHoraMinuto.FormatHoraMinuto), Edit = false }, true);
            }
        }

        /// <summary>
        /// Fills one e-mail description from the group's titles. Recipient, company and client come
        /// from the first title. An empty list returns an object with its default values.
        /// </summary>
        private MV_DadosJsonEmail MontaDadosEmailClientes(TAB_RotinasAutomaticasAlertaFinanceiro configuracaoAlertaFinanceiro, List<MV_FinanceiroTitulos> titulosClientes, List<AnexoEmail> anexos)
        {
            MV_DadosJsonEmail mv_Email = new MV_DadosJsonEmail();

            // The first title stands for the whole group, since all titles in it share client and
            // company.
            var finTitulo = titulosClientes.Select(tit => tit).FirstOrDefault();
            if (finTitulo != null)
            {
                string textoAtualizado = MontaTextoEmail(configuracaoAlertaFinanceiro, finTitulo.DescricaoEmpresas, finTitulo.DescricaoClientes, titulosClientes);

                mv_Email.AssuntoEmail = configuracaoAlertaFinanceiro.AssuntoEmail;
                mv_Email.EmailDestinatario = finTitulo.Email;
                mv_Email.TextoEmail = textoAtualizado;
                mv_Email.CodEmpresas = finTitulo.CodEmpresas;
                mv_Email.Origem = Email.OrigemConfiguracao.EmailRotinasAutomaticas;
                mv_Email.Enviado = false;
                mv_Email.Anexos = anexos;
                // The client label combines code and name. For example, client 12 named "Acme"
                // gives "12 - Acme".
                mv_Email.DescricaoCliente = finTitulo.CodClientes.ToString() + " - " + finTitulo.DescricaoClientes;
                // When history is enabled, the configuration name and every title code are
                // attached so they can be used once the e-mail is handled.
                if(configuracaoAlertaFinanceiro.GravarHistoricoCobrancaTitulo == true)
                {
                    mv_Email.AlertaFinanceiroTitulos.DescricaoConfiguracaoAlertaFinanceiro = configuracaoAlertaFinanceiro.Descricao;
                    mv_Email.AlertaFinanceiroTitulos.CodFinanceiroTitulos = titulosClientes.Select(x => x.Cod).ToList();
                    mv_Email.AlertaFinanceiroTitulos.GravarHistoricoCobrancaTitulo = configuracaoAlertaFinanceiro.GravarHistoricoCobrancaTitulo;
                }
            }

            return mv_Email;
        }

        /// <summary>
        /// Fills the e-mail template. Company, client and day-count tags are replaced first. Title
        /// tags are then handled either by a repeat block or by comma-joined lists, and the HTML
        /// grid is added last.
        /// </summary>
        private string MontaTextoEmail(TAB_RotinasAutomaticasAlertaFinanceiro configuracaoAlertaFinanceiro, string descricaoEmpresas, string descricaoClientes, List<MV_FinanceiroTitulos> titulosClientes)
        {
            string texto = configuracaoAlertaFinanceiro.TextoEnvio;

            TrocarTag(ref texto, "[emp_Descricao]", descricaoEmpresas);
            TrocarTag(ref texto, "[cli_Descricao]", descricaoClientes);
            TrocarTag(ref texto, "[dias_para_o_Vencimento]", configuracaoAlertaFinanceiro.NumeroDias.ToString());

            // A repeat block is used only when both markers are present. Otherwise the else branch
            // joins values across titles.
            if (texto.Contains("[repetir_inicio]") && texto.Contains("[repetir_fim"))
            {
                int posicaoRepetirInicioTag = texto.IndexOf("[repetir_inicio]");
                int posicaoCaracteresRepetirInicioTag = posicaoRepetirInicioTag + "[repetir_inicio]".Length;

                int posicaoRepetirFimTag = texto.IndexOf("[repetir_fim]");

                // Takes the text between the first start marker and the first end marker as the
                // per-title pattern.
                string textoCopia = texto.Substring(posicaoCaracteresRepetirInicioTag, posicaoRepetirFimTag - posicaoCaracteresRepetirInicioTag);
                string textoCopiaTratado = string.Empty;

                // The pattern is filled once per title and the copies are concatenated. For
                // example, "Doc [numero_titulo]; " with titles 101 and 102 gives "Doc 101; Doc
                // 102; ".
                foreach (var titulo in titulosClientes)
                {
                    string textoTitulo = textoCopia;
                    TrocarTag(ref textoTitulo, "[numero_titulo]", titulo.NumeroDocumento);
                    TrocarTag(ref textoTitulo, "[sequencial_titulo]", titulo.Sequencia.ToString());
                    TrocarTag(ref textoTitulo, "[data_vencimento]", FormatHelper.Data(titulo.DataVencimento.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    TrocarTag(ref textoTitulo, "[data_programacao]", FormatHelper.Data(titulo.DataProgramacao.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    TrocarTag(ref textoTitulo, "[valor]", FormatHelper.Valor(titulo.Valor.ToString(), 2, 2));
                    TrocarTag(ref textoTitulo, "[linha_digitavel]", titulo.LinhaDigitavel);

                    textoCopiaTratado += textoTitulo;
                }

                // The whole block, markers included, is swapped for the concatenated copies. Title
                // tags written outside the block stay unreplaced in this branch.
                texto = texto.Replace("[repetir_inicio]" + textoCopia + "[repetir_fim]", textoCopiaTratado);
            }
            else
            {
                // Stray single markers are removed so they do not show in the final text.
                TrocarTag(ref texto, "[repetir_inicio]", string.Empty);
                TrocarTag(ref texto, "[repetir_fim]", string.Empty);

                // Gathers each title tag's values across all titles. With no titles the dictionary
                // stays empty and the tags stay in the text.
                var tagValoresDicionario = new Dictionary<string, List<string>>();

                foreach (var titulo in titulosClientes)
                {
                    AdicionarTagDicionario(tagValoresDicionario, "[numero_titulo]", titulo.NumeroDocumento);
                    AdicionarTagDicionario(tagValoresDicionario, "[sequencial_titulo]", titulo.Sequencia.ToString());
                    AdicionarTagDicionario(tagValoresDicionario, "[data_vencimento]", FormatHelper.Data(titulo.DataVencimento.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    AdicionarTagDicionario(tagValoresDicionario, "[data_programacao]", FormatHelper.Data(titulo.DataProgramacao.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    AdicionarTagDicionario(tagValoresDicionario, "[valor]", FormatHelper.Valor(titulo.Valor.ToString(), 2, 2));
                    AdicionarTagDicionario(tagValoresDicionario, "[linha_digitavel]", titulo.LinhaDigitavel);
                }

                foreach (var tagValor in tagValoresDicionario.Keys)
                {
                    // Values for one tag are joined with ", ". For example, titles 101 and 102
                    // make "[numero_titulo]" read "101, 102".
                    string valorTratado = string.Join(", ", tagValoresDicionario[tagValor]);
                    TrocarTag(ref texto, tagValor, valorTratado);
                }
            }

            // The grid is built only when the template asks for it, and its boleto column depends
            // on the `EnviarBoletos` setting.
            if (texto.Contains("[grid_Titulos]"))
            {
                string corpo = MontaHTMLGridTitulos(titulosClientes, configuracaoAlertaFinanceiro.EnviarBoletos);
                TrocarTag(ref texto, "[grid_Titulos]", corpo);
            }

            return texto;
        }

        /// <summary>
        /// Fills one WhatsApp template component for one title. Only client, day-count and
        /// single-title tags are replaced. Company, repeat-block and grid tags pass through
        /// unchanged.
        /// </summary>
        private string MontaMensagemWhatsapp(TAB_RotinasAutomaticasAlertaFinanceiro configuracaoAlertaFinanceiro, string textoFinal, string descricaoCliente, MV_FinanceiroTitulos tituloCliente)
        {

            // `textoFinal` is a by-value parameter, so `ref` changes only this local copy, which
            // is then returned.
            TrocarTag(ref textoFinal, "[cli_Descricao]", descricaoCliente);
            TrocarTag(ref textoFinal, "[dias_para_o_Vencimento]", configuracaoAlertaFinanceiro.NumeroDias.ToString());
            TrocarTag(ref textoFinal, "[numero_titulo]", tituloCliente.NumeroDocumento);
            TrocarTag(ref textoFinal, "[sequencial_titulo]", tituloCliente.Sequencia.ToString());
            TrocarTag(ref textoFinal, "[data_vencimento]", FormatHelper.Data(tituloCliente.DataVencimento.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
            TrocarTag(ref textoFinal, "[data_programacao]", FormatHelper.Data(tituloCliente.DataProgramacao.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
            TrocarTag(ref textoFinal, "[valor]", FormatHelper.Valor(tituloCliente.Valor.ToString(), 2, 2));
            TrocarTag(ref textoFinal, "[linha_digitavel]", tituloCliente.LinhaDigitavel);

            return textoFinal;
        }

        /// <summary>
        /// Builds an HTML table of the titles with inline styles, which e-mail clients read without
        /// a stylesheet.
        /// </summary>
        private string MontaHTMLGridTitulos(List<MV_FinanceiroTitulos> titulosClientes, bool enviarBoletos)
        {
            string corpo = string.Empty;

            bool branco = true;
            string corLinha = "background-color: #ffffff;";
            string borda = "border: 1px solid #dddddd; text-align: left; padding: 8px;";
            string bordaCentralizada = "border: 1px solid #dddddd; text-align: center; padding: 8px;";
            // The boleto column appears when at least one title uses the PulsarPay intermediary
            // and has a boleto, and boletos are enabled.
            bool isPagSeguroPendente = titulosClientes.Count(x => x.IntermediadorPagamento == TipoDeIntermediadorPagamento.PulsarPay && x.PossuiBoleto) > 0;

            string estilo = "border-radius: 3px; -moz-border-radius: 3px; -webkit-border-radius: 3px; padding: 8px 15px; border: 1px solid #0088c0; background: #00a3e6; color: #ffffff; text-decoration: none; display: inline-block; margin-bottom: 3px; margin-left: 10px;";

            corpo += "<table style='font-family: arial, sans-serif; border-collapse: collapse; width: 100%;'>";
            corpo += "    <tr>";
            corpo += "        <th style='" + borda + corLinha + "'>NF/Doc.</th>";
            corpo += "        <th style='" + borda + corLinha + "'>Seq.</th>";
            corpo += "        <th style='" + borda + corLinha + "'>Data Emissão</th>";
            corpo += "        <th style='" + borda + corLinha + "'>Data Vencimento</th>";
            corpo += "        <th style='" + borda + corLinha + "'>Valor</th>";
            // `&` on two bools gives the same result as `&&`; both sides are simply evaluated.
            if (isPagSeguroPendente & enviarBoletos) corpo += "        <th style='" + borda + corLinha + "'>Boleto</th>";
            corpo += "    </tr>";
            // Setting `branco` to false after the header makes the first data row grey. Rows then
            // alternate grey, white, grey.
            branco = false;

            foreach (var titulo in titulosClientes)
            {
                // Filtro conforme as cores da grid
                corLinha = "background-color: #ffffff;";
                if (!branco)
                    corLinha = "background-color: #dddddd";

                corpo += "    <tr>";
                // For PulsarPay titles with a boleto, when boletos are enabled, the document
                // number becomes a link to the boleto address. Otherwise it is plain text.
                corpo += "        <td style='" + borda + corLinha + "'>" + ((titulo.IntermediadorPagamento == TipoDeIntermediadorPagamento.PulsarPay & enviarBoletos) && titulo.PossuiBoleto ? string.Format(" <a href='{0}' style='font-weight: bold;' target=\"_blank\" >{1}</a> ", titulo.ArquivoBoletoPDF, titulo.NumeroDocumento) : titulo.NumeroDocumento) + "</td>";
                corpo += "        <td style='" + borda + corLinha + "'>" + ConversorHelper.Int(titulo.Sequencia) + "</td>";
                // `DateTime.MinValue` marks a missing date and shows as an empty cell.
                corpo += "        <td style='" + borda + corLinha + "'>" + (titulo.DataEmissao == DateTime.MinValue ? string.Empty : titulo.DataEmissao.ToString("dd/MM/yyyy")) + "</td>";
                corpo += "        <td style='" + borda + corLinha + "'>" + (titulo.DataVencimento == DateTime.MinValue ? string.Empty : titulo.DataVencimento.ToString("dd/MM/yyyy")) + "</td>";
                // The grid shows value plus bank fee, while the text tags show only the value.
                corpo += "        <td style='" + borda + corLinha + "'>" + FormatHelper.Valor((titulo.Valor + titulo.TaxaBancaria), 2, 2) + "</td>";
                // PulsarPay titles with a boleto get a "Visualizar Boleto" button. Other titles
                // with a boleto show "Boleto em Anexo", and the rest show an empty cell.
                if (isPagSeguroPendente & enviarBoletos) corpo += "        <td style='" + bordaCentralizada + corLinha + "'>" + ((titulo.IntermediadorPagamento == TipoDeIntermediadorPagamento.PulsarPay && titulo.PossuiBoleto) ? string.Format(" <a href='{0}' style='{1}' target=\"_blank\" >{2}</a>", titulo.ArquivoBoletoPDF, estilo, "Visualizar Boleto") : (titulo.PossuiBoleto ? "Boleto em Anexo" : "")) + "</td>";
                corpo += "    </tr>";
                branco = !branco;
            }

            corpo += "</table>";

            return corpo;
        }

        /// <summary>
        /// Sends SMS grouped by phone number across every client. When the template names the
        /// company, it sends one SMS per phone and company; otherwise one SMS per phone covering
        /// all its titles.
        /// </summary>
        private void EnviarAlertaFinanceiroSms(TAB_RotinasAutomaticasAlertaFinanceiro tabRotinasAutomaticasAlertaFinanceiro, List<MV_FinanceiroTitulos> titulos)
        {
            // The provider row comes from the configuration and must be present. `Post` already
            // let a missing one through when checking SMS.
            TAB_ConfiguradorProvedores ctConfiguradorProvedores = tabRotinasAutomaticasAlertaFinanceiro.TAB_ConfiguradorProvedores;

            // Phone numbers are de-duplicated as strings. A number shared by two titles or clients
            // gets one combined SMS instead of several.
            List<string> clientesTelefones = titulos.SelectMany(x => x.Telefones).Distinct().ToList();
            List<int> codEmpresas = null;
            MV_EnvioSms novoMvEnvioSms = null;
            bool montarTextoEmpresa = false;
            bool montarLimiteTextoPorTitulo = false;

            // The company tag can only be filled when titles are split per company, so its
            // presence switches to the per-company loop.
            if (tabRotinasAutomaticasAlertaFinanceiro.TextoEnvio.Contains("[emp_Descricao]")) montarTextoEmpresa = true;
            // The grid only goes into an SMS for Zenvia with long SMS enabled and a template
            // containing [grid_Titulos]. Otherwise FinanceiroTitulos stays an empty list and the
            // tag is not replaced.
            if (ctConfiguradorProvedores.TipoProvedor == Util.TipoProvedor.Zenvia && ctConfiguradorProvedores.HabilitarEnvioSMSLongo && tabRotinasAutomaticasAlertaFinanceiro.TextoEnvio.Contains("[grid_Titulos]")) montarLimiteTextoPorTitulo = true;

            foreach (string telefone in clientesTelefones)
            {
                // A new message object per phone carries the provider credentials and the
                // configuration to the sending and failure helpers.
                novoMvEnvioSms = new MV_EnvioSms();
                novoMvEnvioSms.Telefone = telefone;
                novoMvEnvioSms.Senha = ctConfiguradorProvedores.Senha;
                novoMvEnvioSms.TipoProvedor = ctConfiguradorProvedores.TipoProvedor;
                novoMvEnvioSms.TipoAmbienteProvedor = ctConfiguradorProvedores.TipoAmbiente;
                novoMvEnvioSms.HabilitarEnvioSMSLongo = ctConfiguradorProvedores.HabilitarEnvioSMSLongo;
                novoMvEnvioSms.Token = ctConfiguradorProvedores.Token;
                novoMvEnvioSms.Usuario = ctConfiguradorProvedores.Usuario;
                novoMvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro = tabRotinasAutomaticasAlertaFinanceiro;
                novoMvEnvioSms.FinanceiroTitulos = new List<MV_FinanceiroTitulos>();

                if (montarTextoEmpresa)
                {
                    // The companies of every title that lists this phone. For example, a phone
                    // found in titles of companies 1 and 2 gets two SMS messages.
                    codEmpresas = titulos.Where(x => x.Telefones.Contains(telefone)).Select(x => x.CodEmpresas).Distinct().ToList();
                    foreach (int codEmpresa in codEmpresas)
                    {
                        // The same message object is reused for each company. Its titles, client
                        // and company fields are overwritten before each send.
                        List<MV_FinanceiroTitulos> titulosCliente = titulos.Where(x => x.Telefones.Contains(telefone) && x.CodEmpresas == codEmpresa).ToList();
                        if (montarLimiteTextoPorTitulo)
                            novoMvEnvioSms.FinanceiroTitulos = titulosCliente;
                        // `FirstOrDefault` is not null here, because the phone and company both
                        // came from these titles. The client name is taken from the first title
                        // even when the phone belongs to several clients.
                        novoMvEnvioSms.DescricaoCliente = titulosCliente.FirstOrDefault().DescricaoClientes;
                        novoMvEnvioSms.DescricaoEmpresa = titulosCliente.FirstOrDefault().DescricaoEmpresas;
                        RealizarEnvioSms(novoMvEnvioSms, titulosCliente);
                    }
                }
                else
                {
                    // Without the company tag, all titles listing this phone go into one message,
                    // and `DescricaoEmpresa` stays null.
                    List<MV_FinanceiroTitulos> titulosCliente = titulos.Where(x => x.Telefones.Contains(telefone)).ToList();
                    if (montarLimiteTextoPorTitulo)
                        novoMvEnvioSms.FinanceiroTitulos = titulosCliente;
                    novoMvEnvioSms.DescricaoCliente = titulosCliente.FirstOrDefault().DescricaoClientes;
                    RealizarEnvioSms(novoMvEnvioSms, titulosCliente);
                }

            }
        }

        /// <summary>
        /// Sends one SMS and records history on success. A business-rule failure is turned into a
        /// failure notice, while any other exception leaves this method and ends the remaining
        /// sends.
        /// </summary>
        private void RealizarEnvioSms(MV_EnvioSms mvEnvioSms, List<MV_FinanceiroTitulos> financeiroTitulos)
        {
            try
            {
                TipoProvedor tipoProvedorEnvioSMS = mvEnvioSms.TipoProvedor;

                // Configurator code 0 is used because the SMS settings are filled in directly
                // below, not loaded from a stored record.
                ConfiguracoesEnvioMensagem configuracoesEnvioMensagem = new ConfiguracoesEnvioMensagem(0);
                configuracoesEnvioMensagem.ConfigSMS = new Configuracao
                {
                    Ambiente = Evvavex.Util.EnumHelper.RetornaEnum<TipoDeAmbiente>(Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(mvEnvioSms.TipoAmbienteProvedor)),
                    EnviarSMSLongo = mvEnvioSms.HabilitarEnvioSMSLongo,
                    Provedor = Evvavex.Util.EnumHelper.RetornaEnum<TipoDeProvedor>(Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(mvEnvioSms.TipoProvedor)),
                    Senha = mvEnvioSms.Senha,
                    Token = mvEnvioSms.Token,
                    Usuario = mvEnvioSms.Usuario
                };

                // No database context is passed to this sender.
                EnvioMensagem envioMensagem = new EnvioMensagem(tipoProvedorEnvioSMS, configuracoesEnvioMensagem, null);
                envioMensagem.EnviarMensagem(new ParametrosEnvioMensagem()
                {
                    ConteudoMensagem = MontaTextoSms(mvEnvioSms, financeiroTitulos),
                    TelefoneDestinatario = mvEnvioSms.Telefone,
                });

                // History is written only after a send that did not throw.
                if (mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.GravarHistoricoCobrancaTitulo == true)
                    GravarHistoricoCobrancaTitulos(financeiroTitulos, mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.Descricao);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException erro)
            {
                // The client name is added to the error text so the failure notice says whose SMS
                // failed.
                string erroEnvioSms = erro.Message + ". Cliente: " + mvEnvioSms.DescricaoCliente;
                TratarFalhaEnvioSms(mvEnvioSms, erroEnvioSms);
            }
        }

        /// <summary>
        /// Fills the SMS template the same way as the e-mail text. The grid becomes a short
        /// one-line summary, and the result is cut to the provider's length limit.
        /// </summary>
        private string MontaTextoSms(MV_EnvioSms mvEnvioSms, List<MV_FinanceiroTitulos> titulosClientes)
        {
            string texto = mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.TextoEnvio;

            // `DescricaoEmpresa` is null outside the per-company path. The null replacement then
            // removes the tag, although that path is only taken when the tag is absent.
            TrocarTag(ref texto, "[emp_Descricao]", mvEnvioSms.DescricaoEmpresa);
            TrocarTag(ref texto, "[cli_Descricao]", mvEnvioSms.DescricaoCliente);
            TrocarTag(ref texto, "[dias_para_o_Vencimento]", mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.NumeroDias.ToString());

            // Repeat block and comma-joined handling match `MontaTextoEmail`: the first marker
            // pair defines the pattern, and title tags outside the block stay unreplaced.
            if (texto.Contains("[repetir_inicio]") && texto.Contains("[repetir_fim"))
            {
                int posicaoRepetirInicioTag = texto.IndexOf("[repetir_inicio]");
                int posicaoCaracteresRepetirInicioTag = posicaoRepetirInicioTag + "[repetir_inicio]".Length;

                int posicaoRepetirFimTag = texto.IndexOf("[repetir_fim]");

                string textoCopia = texto.Substring(posicaoCaracteresRepetirInicioTag, posicaoRepetirFimTag - posicaoCaracteresRepetirInicioTag);
                string textoCopiaTratado = string.Empty;

                foreach (var titulo in titulosClientes)
                {
                    string textoTitulo = textoCopia;
                    TrocarTag(ref textoTitulo, "[numero_titulo]", titulo.NumeroDocumento);
                    TrocarTag(ref textoTitulo, "[sequencial_titulo]", titulo.Sequencia.ToString());
                    TrocarTag(ref textoTitulo, "[data_vencimento]", FormatHelper.Data(titulo.DataVencimento.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    TrocarTag(ref textoTitulo, "[data_programacao]", FormatHelper.Data(titulo.DataProgramacao.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    TrocarTag(ref textoTitulo, "[valor]", FormatHelper.Valor(titulo.Valor.ToString(), 2, 2));
                    TrocarTag(ref textoTitulo, "[linha_digitavel]", titulo.LinhaDigitavel);

                    textoCopiaTratado += textoTitulo;
                }

                texto = texto.Replace("[repetir_inicio]" + textoCopia + "[repetir_fim]", textoCopiaTratado);
            }
            else
            {
                TrocarTag(ref texto, "[repetir_inicio]", string.Empty);
                TrocarTag(ref texto, "[repetir_fim]", string.Empty);

                var tagValoresDicionario = new Dictionary<string, List<string>>();

                foreach (var titulo in titulosClientes)
                {
                    AdicionarTagDicionario(tagValoresDicionario, "[numero_titulo]", titulo.NumeroDocumento);
                    AdicionarTagDicionario(tagValoresDicionario, "[sequencial_titulo]", titulo.Sequencia.ToString());
                    AdicionarTagDicionario(tagValoresDicionario, "[data_vencimento]", FormatHelper.Data(titulo.DataVencimento.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    AdicionarTagDicionario(tagValoresDicionario, "[data_programacao]", FormatHelper.Data(titulo.DataProgramacao.ToString(), FormatHelper.FormatData.FormatDataSemHoras));
                    AdicionarTagDicionario(tagValoresDicionario, "[valor]", FormatHelper.Valor(titulo.Valor.ToString(), 2, 2));
                    AdicionarTagDicionario(tagValoresDicionario, "[linha_digitavel]", titulo.LinhaDigitavel);
                }

                foreach (var tagValor in tagValoresDicionario.Keys)
                {
                    string valorTratado = string.Join(", ", tagValoresDicionario[tagValor]);
                    TrocarTag(ref texto, tagValor, valorTratado);
                }
            }

            // The summary lists document/sequence and due date per title inside brackets, for
            // example "NF/Doc./Seq Data Venc [101/1 dd/MM/yyyy,102/1 dd/MM/yyyy]". With an empty
            // `FinanceiroTitulos` the tag stays in the text.
            if (texto.Contains("[grid_Titulos]") && mvEnvioSms.FinanceiroTitulos?.Count > 0)
                TrocarTag(ref texto, "[grid_Titulos]", "NF/Doc./Seq Data Venc [" + String.Join(",", mvEnvioSms.FinanceiroTitulos.Select(x => x.NumeroDocumento + "/" + x.Sequencia.ToString() + " " + (x.DataVencimento == DateTime.MinValue ? string.Empty : x.DataVencimento.ToString("dd/MM/yyyy"))).ToArray()) + "]");

            // The length limit is applied last, so the repeat block and summary are included
            // before any cut.
            return RetornaTextoLimitadoProvedor(mvEnvioSms, texto);
        }

        /// <summary>
        /// Cuts text by provider and SMS setting. Providers other than TotalVoice and Zenvia get
        /// the text unchanged.
        /// </summary>
        private string RetornaTextoLimitadoProvedor(MV_EnvioSms mvEnvioSms, string texto)
        {
            switch (mvEnvioSms.TipoProvedor)
            {
                case Util.TipoProvedor.TotalVoice:
                    // limitando texto a 160 caracteres, tamanho padrão _maxlength = 160 (Jalritor.Integracoes.MensagemInstantanea.TotalVoice.SMS.cs)
                    texto = TextoHelper.Substring(texto, 0, 160);
                    break;
                case Util.TipoProvedor.Zenvia:
                    // limitando texto a 160 caracteres caso não tenha a configuração de SMS LONGO, caso tenha o tamanho padrão _maxlength = 1520 (Jalritor.Integracoes.MensagemInstantanea.Zenvia.SMS.cs)
                    if (!mvEnvioSms.HabilitarEnvioSMSLongo)
                        texto = TextoHelper.Substring(texto, 0, 160);
                    else
                        texto = TextoHelper.Substring(texto, 0, 1520);
                    break;
                default:
                    break;
            }

            return texto;
        }

        /// <summary>
        /// Builds a failure notice from the configuration's alert settings and hands it to the
        /// shared failure handler, which receives both recipients and provider credentials.
        /// </summary>
        private void TratarFalhaEnvioSms(MV_EnvioSms mvEnvioSms, string erroEnvioSms)
        {
            // The prefixed message is cut to the provider's limit, so the SMS version of the
            // notice fits the same provider used for the failed send.
            string erroEnvioSmsLimitado = RetornaTextoLimitadoProvedor(mvEnvioSms, "Aviso de falha no envio do alerta financeiro: " + erroEnvioSms);

            // The stored error keeps up to 1000 characters, while the SMS copy uses the
            // provider-limited text. The company is the first configured company, and an empty
            // company list leaves the default int value.
            MV_AvisoFalha mv_AvisoFalha = new MV_AvisoFalha()
            {
                AssuntoAvisoFalha = "Aviso de falha no envio do alerta financeiro",
                ErroFalhaExecucaoRotinasAutomaticas = TextoHelper.Substring(erroEnvioSms, 0, 1000),
                NaoEnviarAvisoFalha = mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.NaoEnviarAvisoFalha,
                EnviarMensagemFalha = mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.EnviarMensagemFalha,
                EnviarEmailFalha = mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.EnviarEmailFalha,
                CodUsuariosMensagemFalha = ConversorHelper.Int(mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.CodUsuariosMensagemFalha),
                EmailFalha = mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.EmailFalha,
                CodEmpresa = ConversorHelper.Int(mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Select(x => x.CodEmpresas).FirstOrDefault()),
                RotinaRotinasAutomaticasLog = RotinaRotinasAutomaticas.AlertaFinanceiro,
                Telefone = mvEnvioSms.TAB_RotinasAutomaticasAlertaFinanceiro.TelefoneMensagemFalha,
                // Envio SMS de falha
                ErroFalhaExecucaoRotinasAutomaticasLimitado = erroEnvioSmsLimitado,
                HabilitarEnvioSMSLongo = mvEnvioSms.HabilitarEnvioSMSLongo,
                Senha = mvEnvioSms.Senha,
                TipoAmbienteProvedor = mvEnvioSms.TipoAmbienteProvedor,
                TipoProvedor = mvEnvioSms.TipoProvedor,
                Token = mvEnvioSms.Token,
                Usuario = mvEnvioSms.Usuario,
            };

            // The handler shares this request's context.
            TratarFalhaRotinasAutomaticas tratarFalhaRotinasAutomaticas = new TratarFalhaRotinasAutomaticas(_db);
            tratarFalhaRotinasAutomaticas.TratarFalha(mv_AvisoFalha);
        }

        /// <summary>
        /// Writes the history of each of the given receivables, naming the routine descricaoRotina.
        /// A routine "Aviso 3 dias" yields "Rotinas Automáticas - Envio de Alerta Financeiro
        /// Efetuado pela Rotina Aviso 3 dias."
        /// </summary>
        private void GravarHistoricoCobrancaTitulos(List<MV_FinanceiroTitulos> mvFinanceiroTitulos, string descricaoRotina)
        {
            // One history entry per code in the list. A code that appears twice gets two entries.
            var codFinanceiros = mvFinanceiroTitulos.Select(x => x.Cod).ToList();

            var texto = $"Rotinas Automáticas - Envio de Alerta Financeiro Efetuado pela Rotina {descricaoRotina}.";

            // Every entry is attributed to the session user of the current context.
            var codUsuario = _db.SessionUser.Cod;

            foreach (var codFinanceiro in codFinanceiros)
            {
                var mvTituloCobranca = new MV_TitulosCobranca
                {
                    Texto = texto,
                    CodFinanceiroTitulos = codFinanceiro,
                    Data = ConversorHelper.Date(),
                    CodUsuariosCriacao = codUsuario,
                    Editar = false
                };

                // Each entry is passed with `false`. Changes are saved once after the loop rather
                // than per entry.
                var gravarTituloCobranca = new GravarTitulosCobranca(_db);
                gravarTituloCobranca.Gravar(mvTituloCobranca, false);
            }

            // With an empty list, `SaveChanges` is not called.
            if (codFinanceiros.Count > 0)
                _db.SaveChanges();
        }

        /// <summary>
        /// Monta os filtros para consultar os Titulos
        /// </summary>
        private Expression<Func<MV_FinanceiroTitulos, bool>> MontarFiltrosTitulos(TAB_RotinasAutomaticasAlertaFinanceiro configuracao, List<int> codEmpresasConfiguracoes = null)
        {
            // The reference date starts at today's midnight and is shifted by the configured
            // number of days.
            DateTime dataFiltro = DateTime.Now.Date;

            Expression<Func<MV_FinanceiroTitulos, bool>> predicate = PredicateBuilder.True<MV_FinanceiroTitulos>();

            // AntesData looks forward and anything else looks back. For example, with 3 days and
            // today the 10th, titles dated the 13th match AntesData and titles dated the 7th match
            // otherwise.
            if (configuracao.TipoAnalise == TipoAnaliseAlertaFinanceiro.AntesData)
                dataFiltro = dataFiltro.AddDays(configuracao.NumeroDias);
            else
                dataFiltro = dataFiltro.AddDays(-configuracao.NumeroDias);

            // E-mail needs a non-empty address and SMS needs at least one phone. WPP adds no
            // contact filter here.
            switch (configuracao.FormaEnvio)
            {
                case FormaEnvioAlertaFinanceiro.Email:
                    predicate = predicate.And(x => x.Email != "");
                    break;
                case FormaEnvioAlertaFinanceiro.SMS:
                    predicate = predicate.And(x => x.Telefones.Count > 0);
                    break;
            }

            // With companies configured, only those companies match. Otherwise every company in
            // `codEmpresasConfiguracoes` is excluded.
            if (configuracao.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas?.Count > 0)
            {
                var empresas = configuracao.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Select(x => x.CodEmpresas);
                predicate = predicate.And(x => empresas.Contains(x.CodEmpresas));
            }
            else
            {
                // pegar as outras empresas que não estão na última configuração do alerta financeiro
                predicate = predicate.And(x => !codEmpresasConfiguracoes.Contains(x.CodEmpresas));
            }

            // The chosen date field must equal the midnight reference date. A `TipoAnaliseData`
            // outside these three adds no date filter.
            if (configuracao.TipoAnaliseData == TipoAnaliseDataAlertaFinanceiro.DataVencimento)
                predicate = predicate.And(x => x.DataVencimento == dataFiltro);
            else if (configuracao.TipoAnaliseData == TipoAnaliseDataAlertaFinanceiro.DataProgramacao)
                predicate = predicate.And(x => x.DataProgramacao == dataFiltro);
            else if (configuracao.TipoAnaliseData == TipoAnaliseDataAlertaFinanceiro.DataEmissao)
                predicate = predicate.And(x => x.DataEmissao == dataFiltro);

            // ComBoleto and SemBoleto narrow titles by boleto presence. Any other value leaves
            // both kinds in.
            if (configuracao.TipoFiltroBoleto == TipoFiltroBoleto.ComBoleto)
                predicate = predicate.And(x => x.PossuiBoleto == true);
            if (configuracao.TipoFiltroBoleto == TipoFiltroBoleto.SemBoleto)
                predicate = predicate.And(x => x.PossuiBoleto == false);

            // When situations are configured, only titles in those situations match. An empty or
            // null list adds no situation filter.
            if (configuracao.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao?.Count > 0)
            {
                var codSituacaoTitulos = configuracao.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao.Select(x => x.CodFinanceiroTitulosSituacao);
                predicate = predicate.And(x => codSituacaoTitulos.Contains(x.CodFinanceiroTitulosSituacao));
            }
            return predicate;
        }
    }
}

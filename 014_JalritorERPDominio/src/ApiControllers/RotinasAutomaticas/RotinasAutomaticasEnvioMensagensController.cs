/*
 * Runs one automatic client-messaging routine, requested by its key through an HTTP POST. Post
 * checks the request, opens the database context kept in _db, and loads the routine's
 * configuration. CarregaDadosClientes then builds a client query whose filter comes from
 * MontarFiltrosClientes; the filter depends on the send channel and on the routine type
 * (birthdays, or clients with or without sales in a window). GravarTarefaEnvioMensagens picks the
 * channel: email queues one scheduled email task, SMS sends once per distinct phone through a
 * provider, and WhatsApp sends a template to each client phone. Once a send succeeds or the email
 * task is stored, GravarClientesOcorrencias records a client occurrence.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioEmail.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.DeParaEnvioMensagem;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Email;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using LinqKit;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Email.Email;
using FormatHelper = Evvavex.Util.FormatHelper;
using TipoProvedor = Jalritor.Util.TipoProvedor;
using TipoDeAmbiente = Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeAmbiente;
using TipoDeProvedor = Jalritor.Integracoes.MensagemInstantanea.Enumerados.TipoDeProvedor;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public class RotinasAutomaticasEnvioMensagensController : ApiController
    {
        /// <summary>
        /// Created in Post for each request and read by every private method, so none of them can
        /// run before Post assigns it.
        /// </summary>
        private DataBaseEntities _db;

        [HttpPost]
        [Route("RotinasAutomaticas/EnvioMensagens")]
        public IHttpActionResult Post([FromBody] int codRotinasAutomaticasEnvioMensagens)
        {
            // Only RegraDeNegocioException is turned into a 500 response; any other exception
            // leaves the action unhandled.
            try
            {
                // Validation runs before any database context is created.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                _db = new DataBaseEntities(true);

                // Find looks the routine up by primary key.
                var configuracao = _db.TAB_RotinasAutomaticasEnvioMensagens.Find(codRotinasAutomaticasEnvioMensagens);

                // An SMS routine whose provider is set to not used ends with 200 and sends
                // nothing; if no provider row is linked, the null-conditional gives null, the test
                // fails and processing goes on.
                if (configuracao.FormaEnvio == FormaEnvioMensagens.SMS && configuracao.TAB_ConfiguradorProvedores?.TipoAmbiente ==
                    TipoAmbienteProvedor.NaoUtiliza)
                    return Ok();

                var dadosClientes = new List<MV_EnvioMensagensDadosClientes>();

                // Replaces the empty list created just above.
                dadosClientes = CarregaDadosClientes(configuracao);

                // When no client passes the filters, nothing is queued, sent or recorded.
                if (dadosClientes.Count > 0)
                    GravarTarefaEnvioMensagens(configuracao, dadosClientes);

                return Ok();
            }
            catch (RegraDeNegocioException e)
            {
                return InternalServerError(e);
            }
        }

        private List<MV_EnvioMensagensDadosClientes> CarregaDadosClientes(TAB_RotinasAutomaticasEnvioMensagens configuracao)
        {
            // Builds a query that has not run yet: Email comes from the database function
            // FUN_EmailCliente with the financial email type, and Telefones lists the descriptions
            // of the client's TAB_Clientes phones with type code 3 whose EnviarSMS is true, a null
            // flag counting as false.
            var _cliente = _db.TAB_Clientes.Select(cli => new MV_EnvioMensagensDadosClientes()
            {
                CodClientes = cli.Cod,
                DataAniversario = cli.DataNascimento,
                DescricaoClientes = cli.Descricao,
                Email = _db.FUN_EmailCliente(cli.Cod, (int)TipoEmail.Financeiro),
                Telefones = _db.TAB_Telefones
                    .Where(tel => tel.CodCadastro == cli.Cod && tel.CodTelefonesTipos == 3 && tel.Tabela.Equals("TAB_Clientes") &&
                                  (tel.EnviarSMS ?? false) == true)
                    .Select(tel => tel.Descricao).ToList(),
            });

            // The predicate depends on the channel and the routine type of this configuration.
            var filtrosAnd = MontarFiltrosClientes(configuracao);

            // AsExpandable lets LinqKit expand the composed predicate so the filter is translated
            // into the same query, then ToList runs it.
            return _cliente.AsExpandable().Where(filtrosAnd).ToList();
        }


        /// <summary>
        /// Starts from an always-true predicate and ANDs one condition per rule, so a routine
        /// matching no branch selects every client.
        /// </summary>
        private System.Linq.Expressions.Expression<System.Func<MV_EnvioMensagensDadosClientes, bool>> MontarFiltrosClientes(TAB_RotinasAutomaticasEnvioMensagens configuracao)
        {
            System.Linq.Expressions.Expression<System.Func<MV_EnvioMensagensDadosClientes, bool>> filtrosAnd = PredicateBuilder.True<MV_EnvioMensagensDadosClientes>();

            // Email requires a non-empty email; SMS and WPP both require at least one phone from
            // the projection; any other channel adds no condition.
            switch (configuracao.FormaEnvio)
            {
                case FormaEnvioMensagens.Email:
                    filtrosAnd = PredicateBuilder.And(filtrosAnd, x => x.Email != "");
                    break;
                case FormaEnvioMensagens.SMS:
                    filtrosAnd = PredicateBuilder.And(filtrosAnd, x => x.Telefones.Count > 0);
                    break;
                case FormaEnvioMensagens.WPP:
                    filtrosAnd = PredicateBuilder.And(filtrosAnd, x => x.Telefones.Count > 0);
                    break;
            }

            // Birthday matching compares only day and month, so the birth year is ignored.
            if (configuracao.TipoRotina == TipoRotinaEnvioMensagens.MensagemAniversariantes)
            {
                var dias = configuracao.Dias;
                var diaEnvio = configuracao.DiaEnvio;

                // Today's day and month are computed once here and captured in the expression as
                // fixed values.
                var diaAtual = DateTime.Today.Day;
                var mesAtual = DateTime.Today.Month;
                var dataAtual = DateTime.Today;

                switch (diaEnvio)
                {
                    case DiaEnvio.NoDia:
                        filtrosAnd = PredicateBuilder.And(filtrosAnd,
                            x => x.DataAniversario.Value.Day == diaAtual && x.DataAniversario.Value.Month == mesAtual);
                        break;
                    case DiaEnvio.DiasAntes:
                        // Sends ahead of the birthday: with today 10 March and Dias 3, the target
                        // is 13 March; across a month, 30 January plus 3 gives 2 February.
                        var dataAnterior = dataAtual.AddDays(dias);

                        filtrosAnd = PredicateBuilder.And(filtrosAnd,
                            x => x.DataAniversario.Value.Day == dataAnterior.Day && x.DataAniversario.Value.Month == dataAnterior.Month);
                        break;
                    case DiaEnvio.DiasDepois:
                        // Sends after the birthday: with today 2 March in a non-leap year and Dias
                        // 5, the target is 25 February.
                        var dataPosterior = dataAtual.AddDays(-dias);

                        filtrosAnd = PredicateBuilder.And(filtrosAnd,
                            x => x.DataAniversario.Value.Day == dataPosterior.Day && x.DataAniversario.Value.Month == dataPosterior.Month);
                        break;
                }
            }
            else if (configuracao.TipoRotina == TipoRotinaEnvioMensagens.MensagemClientesSemVendas ||
                     configuracao.TipoRotina == TipoRotinaEnvioMensagens.MensagemClientesComVendas)
            {
                // dataFim is tomorrow at midnight, so the occurrence check below covers only
                // today, from midnight up to but not including the next midnight.
                var dataAtual = DateTime.Today;
                var dataFim = dataAtual.AddDays(1);

                // With DiasAnalise zero or negative the window starts today; with 30 and today 31
                // May it starts 1 May.
                var dataFiltroDiasAnalise = dataAtual;

                if (configuracao.DiasAnalise > 0)
                {
                    dataFiltroDiasAnalise = dataAtual.AddDays(-configuracao.DiasAnalise);
                }

                // An empty list of nature codes means notes of any operation nature count.
                var naturezasPermitidas = configuracao.TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes.Select(n => n.CodNaturezasOperacoes)
                    .ToList();

                if (configuracao.TipoRotina == TipoRotinaEnvioMensagens.MensagemClientesSemVendas)
                {
                    // Without-sales clients have no qualifying note from dataFiltroDiasAnalise up
                    // to today at midnight, and no occurrence today whose text contains the
                    // without-sales phrase.
                    filtrosAnd = PredicateBuilder.And(filtrosAnd, cliente =>
                        !_db.TAB_Notas.Any(nt => nt.CodClientes == cliente.CodClientes && nt.DataEmissao >= dataFiltroDiasAnalise &&
                                                 nt.DataEmissao <= dataAtual && (naturezasPermitidas.Count == 0 || naturezasPermitidas.Contains(nt.CodNaturezaOperacao))) && 
                                                 !_db.TAB_ClientesOcorrencias.Any(occ => occ.CodClientes == cliente.CodClientes && occ.Texto.Contains("Mensagem para Clientes sem Vendas") &&
                                                        occ.Data >= dataAtual && occ.Data < dataFim));
                }
                else
                {
                    // With-sales clients need a qualifying note in the window, and either no
                    // occurrence containing the with-sales phrase or a note created after the
                    // latest such occurrence, so another message needs a sale newer than the last
                    // one recorded.
                    filtrosAnd = PredicateBuilder.And(filtrosAnd, cliente =>
                        _db.TAB_Notas.Any(nt => nt.CodClientes == cliente.CodClientes && nt.DataEmissao >= dataFiltroDiasAnalise &&
                                                 nt.DataEmissao <= dataAtual && (naturezasPermitidas.Count == 0 || naturezasPermitidas.Contains(nt.CodNaturezaOperacao)) &&
                                                 (!_db.TAB_ClientesOcorrencias.Any(occ => occ.CodClientes == cliente.CodClientes && occ.Texto.Contains("Mensagem para Clientes com Vendas")) ||
                                                  nt.DataCriacao > _db.TAB_ClientesOcorrencias.Where(occ => occ.CodClientes == cliente.CodClientes && occ.Texto.Contains("Mensagem para Clientes com Vendas"))
                                                      .Max(occ => occ.Data))));
                }
            }

            // Returned still unexpanded; CarregaDadosClientes applies it with AsExpandable.
            return filtrosAnd;
        }

        /// <summary>
        /// Dispatches by channel; any FormaEnvio other than the three listed does nothing.
        /// </summary>
        private void GravarTarefaEnvioMensagens(TAB_RotinasAutomaticasEnvioMensagens configuracao,
            List<MV_EnvioMensagensDadosClientes> dadosClientes)
        {
            switch (configuracao.FormaEnvio)
            {
                case FormaEnvioMensagens.Email:
                    GravarTarefaEnvioEmail(configuracao, dadosClientes);
                    break;

                case FormaEnvioMensagens.SMS:
                    EnviarMensagemSms(configuracao, dadosClientes);
                    break;

                case FormaEnvioMensagens.WPP:
                    GravarTarefaEnvioWhatsapp(configuracao, dadosClientes);
                    break;
            }
        }

        /// <summary>
        /// Collects one email entry per client and stores them all in a single task rather than
        /// sending directly.
        /// </summary>
        private void GravarTarefaEnvioEmail(TAB_RotinasAutomaticasEnvioMensagens configuracao,
            List<MV_EnvioMensagensDadosClientes> dadosClientes)
        {
            var listaEmails = new List<MV_DadosJsonEmail>();

            var anexos = new List<AnexoEmail>();
            var descricaoTipoRotina = configuracao.TipoRotina.RetornaDescricaoDoEnumerado(true);

            foreach (var cliente in dadosClientes)
            {
                // Each client gets its own new, empty attachment list.
                anexos = new List<AnexoEmail>();

                listaEmails.Add(MontaDadosEmailClientes(
                    configuracao, cliente, anexos));
            }

            // Because Post calls this only with a non-empty client list, this test holds there.
            if (listaEmails.Count > 0)
            {
                // The task is stored with one minute added to the current time, formatted by
                // FormatHelper.Hora, as its send time, and with the routine key as its control
                // code.
                new GravarRotinasAutomaticasEnvioEmail(_db).Gravar(new MV_EnvioEmail
                {
                    JsonEmail = listaEmails,
                    Tipo = TipoRotinasAutomaticasEnvioEmail.EnvioMensagem,
                    CodigoControle = configuracao.Cod,
                    HorarioEnvio = FormatHelper.Hora(DateTime.Now.AddMinutes(1)),
                    Edit = false
                }, true);

                // Occurrences are recorded once the task is stored, not after each email is
                // delivered.
                GravarClientesOcorrencias(configuracao, dadosClientes);
            }
        }

        /// <summary>
        /// A null client gives back an MV_DadosJsonEmail with no fields set.
        /// </summary>
        private MV_DadosJsonEmail MontaDadosEmailClientes(TAB_RotinasAutomaticasEnvioMensagens configuracaoEnvioMensagens,
            MV_EnvioMensagensDadosClientes dadosCliente, List<AnexoEmail> anexos)
        {
            var pessoaEnvioEmail = new MV_DadosJsonEmail();

            if (dadosCliente != null)
            {
                var texto = MontaTextoEmail(configuracaoEnvioMensagens, dadosCliente);

                pessoaEnvioEmail.AssuntoEmail = configuracaoEnvioMensagens.AssuntoEmail;
                pessoaEnvioEmail.EmailDestinatario = dadosCliente.Email;
                pessoaEnvioEmail.TextoEmail = texto;
                pessoaEnvioEmail.Origem = OrigemConfiguracao.EmailRotinasAutomaticas;
                pessoaEnvioEmail.Enviado = false;
                pessoaEnvioEmail.Anexos = anexos;
                // Client code 42 named X gives "42 - X".
                pessoaEnvioEmail.DescricaoCliente = dadosCliente.CodClientes + " - " + dadosCliente.DescricaoClientes;
            }

            return pessoaEnvioEmail;
        }

        /// <summary>
        /// Only the [cli_Descricao] tag is replaced; any other tag stays as typed in TextoEnvio.
        /// </summary>
        private string MontaTextoEmail(TAB_RotinasAutomaticasEnvioMensagens configuracaoEnvioMensagens,
            MV_EnvioMensagensDadosClientes dadosCliente)
        {
            var texto = configuracaoEnvioMensagens.TextoEnvio;
            TrocarTag(ref texto, "[cli_Descricao]", dadosCliente.DescricaoClientes);

            return texto;
        }

        /// <summary>
        /// String.Replace swaps every occurrence of the tag, and ref writes the result back into
        /// the caller's variable.
        /// </summary>
        private void TrocarTag(ref string texto, string tag, string valor)
        {
            texto = texto.Replace(tag, valor);
        }

        #region Envio de Mensagem SMS

        /// <summary>
        /// Phones are deduplicated across all clients, so clients who share a number get one SMS,
        /// addressed by the first matching client's name.
        /// </summary>
        private void EnviarMensagemSms(TAB_RotinasAutomaticasEnvioMensagens tabRotinasAutomaticasEnvioMensagens, List<MV_EnvioMensagensDadosClientes> dadosClientes)
        {
            var configuradorProvedores = tabRotinasAutomaticasEnvioMensagens.TAB_ConfiguradorProvedores;

            var telefonesEnvio =
                dadosClientes.SelectMany(x => x.Telefones).Distinct().ToList();

            MV_EnvioSms mvEnvioSms = null;

            foreach (var telefone in telefonesEnvio)
            {
                mvEnvioSms = new MV_EnvioSms
                {
                    Telefone = telefone,
                    Senha = configuradorProvedores.Senha,
                    TipoProvedor = configuradorProvedores.TipoProvedor,
                    TipoAmbienteProvedor = configuradorProvedores.TipoAmbiente,
                    HabilitarEnvioSMSLongo = configuradorProvedores.HabilitarEnvioSMSLongo,
                    Token = configuradorProvedores.Token,
                    Usuario = configuradorProvedores.Usuario,
                    TAB_RotinasAutomaticasEnvioMensagens = tabRotinasAutomaticasEnvioMensagens
                };

                // Every client with this number goes to RealizarEnvioSms, so each of them gets an
                // occurrence on success.
                var clientesComTargetTelefone = dadosClientes.Where(x => x.Telefones.Contains(telefone)).ToList();

                // FirstOrDefault finds a client here because each phone was taken from these same
                // clients.
                mvEnvioSms.DescricaoCliente = clientesComTargetTelefone.FirstOrDefault().DescricaoClientes;

                RealizarEnvioSms(mvEnvioSms, clientesComTargetTelefone, tabRotinasAutomaticasEnvioMensagens);
            }
        }

        /// <summary>
        /// Sends one SMS and records occurrences for the clients passed in; a business-rule failure
        /// is reported and not rethrown, so the caller's loop moves on to the next phone.
        /// </summary>
        private void RealizarEnvioSms(MV_EnvioSms mvEnvioSms, List<MV_EnvioMensagensDadosClientes> dadosClientes,
            TAB_RotinasAutomaticasEnvioMensagens configuracao)
        {
            try
            {
                var tipoProvedor = mvEnvioSms.TipoProvedor;

                ConfiguracoesEnvioMensagem configEnvioMensagem = new ConfiguracoesEnvioMensagem(0);

                // Provider and environment values go from the routine's enums to the integration
                // enums through their numeric ids, so both enums must use the same ids.
                configEnvioMensagem.ConfigSMS = new Configuracao()
                {
                    Ambiente = EnumHelper.RetornaEnum<TipoDeAmbiente>(EnumHelper.RetornaIdDoEnumerado(mvEnvioSms.TipoAmbienteProvedor)),
                    EnviarSMSLongo = mvEnvioSms.HabilitarEnvioSMSLongo,
                    Provedor = EnumHelper.RetornaEnum<TipoDeProvedor>(EnumHelper.RetornaIdDoEnumerado(mvEnvioSms.TipoProvedor)),
                    Senha = mvEnvioSms.Senha,
                    Token = mvEnvioSms.Token,
                    Usuario = mvEnvioSms.Usuario
                };

                // The text is built per phone with the client name and the provider's length limit
                // applied.
                new EnvioMensagem(tipoProvedor, configEnvioMensagem).EnviarMensagem(new ParametrosEnvioMensagem
                {
                    ConteudoMensagem = MontaTextoSms(mvEnvioSms),
                    TelefoneDestinatario = mvEnvioSms.Telefone
                });

                // Runs only after EnviarMensagem returns without throwing.
                GravarClientesOcorrencias(configuracao, dadosClientes);
            }
            catch (RegraDeNegocioException e)
            {
                // The client name is appended so the failure notice shows who missed the message.
                string erroEnvioSms = e.Message + ". Cliente: " + mvEnvioSms.DescricaoCliente;
                TratarFalhaEnvioSms(mvEnvioSms, erroEnvioSms);
            }
        }        

        private string MontaTextoSms(MV_EnvioSms mvEnvioSms)
        {
            var texto = mvEnvioSms.TAB_RotinasAutomaticasEnvioMensagens.TextoEnvio;
            TrocarTag(ref texto, "[cli_Descricao]", (mvEnvioSms.DescricaoCliente));

            return RetornaTextoLimitadoProvedor(mvEnvioSms, texto);
        }

        /// <summary>
        /// ZenviaV2 is held to 160 characters; Avanti to 160, or 1520 when long SMS is enabled;
        /// other providers get the text unchanged. A 200-character text for Avanti without long SMS
        /// keeps its first 160.
        /// </summary>
        private string RetornaTextoLimitadoProvedor(MV_EnvioSms mvEnvioSms, string texto)
        {
            switch (mvEnvioSms.TipoProvedor)
            {
                case TipoProvedor.ZenviaV2:
                    texto = TextoHelper.Substring(texto, 0, 160);
                    break;
                case TipoProvedor.Avanti:
                    if (!mvEnvioSms.HabilitarEnvioSMSLongo)
                        texto = TextoHelper.Substring(texto, 0, 160);
                    else
                        texto = TextoHelper.Substring(texto, 0, 1520);
                    break;
            }

            return texto;
        }

        /// <summary>
        /// Hands the failure to TratarFalhaRotinasAutomaticas with the routine's notice settings
        /// and the same SMS provider credentials.
        /// </summary>
        private void TratarFalhaEnvioSms(MV_EnvioSms mvEnvioSms, string erroEnvioSms)
        {
            // The short version is cut to the provider's SMS limit; the full error below is kept
            // to 1000 characters.
            string erroEnvioSmsLimitado = RetornaTextoLimitadoProvedor(mvEnvioSms, "Aviso de falha no envio de mensagem: " + erroEnvioSms);

            new TratarFalhaRotinasAutomaticas(_db).TratarFalha(new MV_AvisoFalha
                {
                    AssuntoAvisoFalha = "Aviso de falha no envio de mensagem",
                    ErroFalhaExecucaoRotinasAutomaticas = TextoHelper.Substring(erroEnvioSms, 0, 1000),
                    NaoEnviarAvisoFalha = mvEnvioSms.TAB_RotinasAutomaticasEnvioMensagens.NaoEnviarAvisoFalha,
                    EnviarMensagemFalha = mvEnvioSms.TAB_RotinasAutomaticasEnvioMensagens.EnviarMensagemFalha,
                    EnviarEmailFalha = mvEnvioSms.TAB_RotinasAutomaticasEnvioMensagens.EnviarEmailFalha,
                    CodUsuariosMensagemFalha = ConversorHelper.Int(mvEnvioSms.TAB_RotinasAutomaticasEnvioMensagens.CodUsuariosMensagemFalha),
                    EmailFalha = mvEnvioSms.TAB_RotinasAutomaticasEnvioMensagens.EmailFalha,
                    RotinaRotinasAutomaticasLog = Jalritor.ERP.Dominio.Repositorio.ModelERP.RotinaRotinasAutomaticas.EnvioDeMensagens,
                    Telefone = mvEnvioSms.TAB_RotinasAutomaticasEnvioMensagens.TelefoneMensagemFalha,
                    ErroFalhaExecucaoRotinasAutomaticasLimitado = erroEnvioSmsLimitado,
                    HabilitarEnvioSMSLongo = mvEnvioSms.HabilitarEnvioSMSLongo,
                    Senha = mvEnvioSms.Senha,
                    TipoAmbienteProvedor = mvEnvioSms.TipoAmbienteProvedor,
                    TipoProvedor = mvEnvioSms.TipoProvedor,
                    Token = mvEnvioSms.Token,
                    Usuario = mvEnvioSms.Usuario
                });
        }

        #endregion

        #region Envio de Mensagem Whatsapp

        /// <summary>
        /// Returns without sending when the routine has no template or no provider linked, since
        /// GetValueOrDefault turns a missing key into 0.
        /// </summary>
        private void GravarTarefaEnvioWhatsapp(TAB_RotinasAutomaticasEnvioMensagens configuracao,
            List<MV_EnvioMensagensDadosClientes> dadosClientes)
        {
            var codTemplate = configuracao.CodTemplatesMensagens.GetValueOrDefault();

            if (codTemplate == 0)
                return;

            var codConfiguradorProvedores = configuracao.CodConfiguradorProvedores.GetValueOrDefault();

            if (codConfiguradorProvedores == 0)
                return;

            MV_TemplateConfigEnvioMensagem templateEscolhido = new PesquisarTemplate(_db).PesquisarDadosConfigEnvioMensagem(codTemplate);

            var parametros = new ParametrosEnvioMensagem();

            // The de-para rows for this routine supply one template component each, ordered by
            // component name; each ValorTag has the client name put in per client.
            var de = new ConsultarDePara(_db).Consultar(configuracao.Cod);

            var lstDePara = de
                .OrderBy(x => x.NomeComponenteTemplate)
                .Select(x => new { x.ValorTag, x.NomeComponenteTemplate }).ToList();

            // One ParametrosEnvioMensagem is reused for every client and phone; fields set in the
            // loops are overwritten on each pass, while the template and file fields stay the
            // same.
            parametros.ConteudoMensagem = templateEscolhido.Exemplo;
            parametros.Whatsapp = new ConfiguracoesWhatsapp();

            parametros.Whatsapp.NomeTemplate = templateEscolhido.Nome;
            parametros.Whatsapp.CodTemplatesMensagens = templateEscolhido.CodTemplatesMensagens;
            parametros.Whatsapp.CodConfiguradorProvedores = templateEscolhido.CodConfiguradorProvedores;


            List<MV_EnvioMensagensDadosClientes> mvDadosClientes = new List<MV_EnvioMensagensDadosClientes>();

            var codsClientes = dadosClientes.Select(x => x.CodClientes).Distinct().ToList();

            var arquivo = configuracao.Arquivo;

            // A file is attached only when the template header is media and the routine has
            // non-empty file bytes.
            if (templateEscolhido.Cabecalho == CabecalhoTemplate.Midia && arquivo != null && arquivo.Length > 0)
            {
                var extAndMemoria = ArquivosHelper.RetornaExtensaoMimeType(arquivo);

                // The MIME prefix comes from the template media type and dots are removed
                // afterwards: an image template with extension ".PNG" gives "image/.png", then
                // "image/png".
                var tipoArquivo = RetornaMediaTypeArquivo(templateEscolhido.Midia, extAndMemoria.Item1).Replace(".", "");

                parametros.Whatsapp.EnviarDocumento = true;
                parametros.Whatsapp.Arquivo = arquivo;
                parametros.Whatsapp.NomeArquivo = "Arquivo";
                parametros.Whatsapp.MIMEType = tipoArquivo;
            }

            foreach (var codClientes in codsClientes)
            {
                // Holds this client's entries; its first entry supplies the name used in the
                // template components.
                mvDadosClientes = dadosClientes.Where(x => x.CodClientes.Equals(codClientes)).ToList();

                parametros.Whatsapp.ComponentesTemplate = lstDePara.Select(x =>
                    MontaMensagemWhatsapp(configuracao, x.ValorTag, mvDadosClientes.FirstOrDefault().DescricaoClientes)).ToList();

                // Phones are read from the database again with different rules from those used to
                // select clients, keyed by phone code.
                var telefonesCliente = RetornaTelefonesCliente(codClientes);

                parametros.CodClientes = codClientes;

                foreach (var tel in telefonesCliente)
                {
                    parametros.OrigemContato = OrigemContato.Cliente;
                    parametros.CodTelefones = tel.Key;
                    parametros.TelefoneDestinatario = tel.Value;

                    // A business-rule failure on one phone is ignored and the loop goes on to the
                    // next phone; no failure notice is made here.
                    try
                    {
                        new EnvioMensagem(TipoProvedor.Whatsapp, new ConfiguracoesEnvioMensagem(configuracao.CodConfiguradorProvedores.GetValueOrDefault())).EnviarMensagem(parametros);
                        // Runs per successful phone, so a client reached on two phones gets two
                        // sets of occurrences.
                        GravarClientesOcorrencias(configuracao, mvDadosClientes);
                    }
                    catch (RegraDeNegocioException)
                    {
                    }
                }
            }

            arquivo = null;
        }

        /// <summary>
        /// Selects phones of this client in TAB_Clientes with EnviarSMS true and
        /// FinalidadeEnvioMensagem Geral; starting from False and ORing one condition leaves just
        /// that condition.
        /// </summary>
        private Dictionary<int, string> RetornaTelefonesCliente(int codClientes)
        {
            var targetTelefones = _db.TAB_Telefones.AsQueryable();

            targetTelefones = targetTelefones.Where(x => x.CodCadastro == codClientes && x.Tabela.Equals("TAB_Clientes") && x.EnviarSMS == true);

            var predicadoTelefone = PredicateBuilder.False<TAB_Telefones>();

            predicadoTelefone = predicadoTelefone.Or(x => x.FinalidadeEnvioMensagem == TipoEmail.Geral);

            targetTelefones = targetTelefones.AsExpandable().Where(predicadoTelefone);

            // Maps phone code to description for use as CodTelefones and TelefoneDestinatario.
            var telefones = targetTelefones
                .Select(x => new { x.Cod, x.Descricao })
                .ToDictionary(x => x.Cod, x => x.Descricao);

            return telefones;
        }

        private string MontaMensagemWhatsapp(TAB_RotinasAutomaticasEnvioMensagens configuracao, string textoFinal, string descricaoCliente)
        {
            TrocarTag(ref textoFinal, "[cli_Descricao]", descricaoCliente);

            return textoFinal;
        }

        /// <summary>
        /// Image media gives "image/" plus the lowercase extension; any other media gives
        /// "application/".
        /// </summary>
        private string RetornaMediaTypeArquivo(MidiaTemplate midia, string extensaoArquivo)
        {
            if (midia == MidiaTemplate.Imagem)
            {
                return "image/" + extensaoArquivo.ToLower();
            }
            else
            {
                return "application/" + extensaoArquivo.ToLower();
            }
        }

        #endregion

        /// <summary>
        /// Writes one finished occurrence per entry in the list, so a client listed twice is
        /// recorded twice.
        /// </summary>
        private void GravarClientesOcorrencias(TAB_RotinasAutomaticasEnvioMensagens configuracao, List<MV_EnvioMensagensDadosClientes> dadosClientes)
        {
            var descricaoTipoRotina = configuracao.TipoRotina.RetornaDescricaoDoEnumerado(true);

            foreach (var cliente in dadosClientes)
            {
                var clienteOcorrencia = new MV_ClientesOcorrencias();

                clienteOcorrencia.CodClientes = cliente.CodClientes;
                // Uses the current time, which falls in today's range that the without-sales
                // filter checks.
                clienteOcorrencia.Data = DateTime.Now;
                clienteOcorrencia.TipoOcorrencia = TipoOcorrencia.Registro;
                clienteOcorrencia.Finalizado = true;
                // The text joins the routine description and the routine-type description with an
                // underscore, as "Descricao_TypeDescription".
                clienteOcorrencia.Texto = string.Format("{0}_{1}", configuracao.Descricao, descricaoTipoRotina);
                // The creator is the active user of the database context.
                clienteOcorrencia.CodUsuariosCriador = _db.UsuarioAtivo.Cod;
                new ClientesOcorrencias(_db).Gravar(clienteOcorrencia);
            }
        }
    }
}

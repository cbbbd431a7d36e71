/*
 * Sends ERP e-mail through the Jalritor.Util sender, choosing SMTP settings from TAB_Configuracao
 * rows. The constructor resolves one configuration into ConfiguracaoEmail.
 * RetornaConfiguracaoEmail loads the rows for the company and user and tries four company/user
 * matches, from most to least specific. RetornaOrigemEmail maps each candidate row to the columns
 * of the requested origin, falling back to the row's default columns. Every EnviarEmail overload
 * ends in the six-argument list version, which skips client code 1000, uses the stored settings
 * when they hold an address (fixed settings otherwise), picks a company logo and hands everything
 * to the util sender.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Email.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Email;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Email
{
    /// <summary>
    /// Holds one context and one resolved configuration per instance, so every send from an
    /// instance uses the same settings; a different company, user or origin needs a new instance.
    /// </summary>
    public class Email
    {
        /// <summary>
        /// Supplies the session user, the active user, the configuration table and the HTTP context
        /// used to map the logo path.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Only read to choose the logo file, where null maps to company 1.
        /// </summary>
        private int? _codEmpresa;
        /// <summary>
        /// Public and read at each send, so a caller may replace it after construction; an empty
        /// Email here makes the send use the fixed settings.
        /// </summary>
        public MV_Email ConfiguracaoEmail;
        /// <summary>
        /// With emailEvvavex true no configuration is read and ConfiguracaoEmail stays empty, so
        /// sending uses the fixed settings. _codEmpresa also stays null, which selects the logo for
        /// company 1.
        /// </summary>
        public Email(DataBaseEntities db, OrigemConfiguracao origemConfiguracao = OrigemConfiguracao.EmailPadrao, int? codEmpresas = null, int? codUsuarios = null, bool emailEvvavex = false)
        {
            // A new context is created when none is passed.
            _db = db ?? new DataBaseEntities();
            // Starting from an empty MV_Email keeps this field non-null when the lookup is
            // skipped, since the send reads ConfiguracaoEmail.Email without a null check.
            ConfiguracaoEmail = new MV_Email();
            if (!emailEvvavex)
            {
                _codEmpresa = codEmpresas;
                ConfiguracaoEmail = RetornaConfiguracaoEmail(codEmpresas, codUsuarios, origemConfiguracao);
            }
        }

        /// <summary>
        /// The overloads fill in defaults and delegate: a single recipient becomes a one-item list,
        /// missing attachments become null and a missing footer becomes string.Empty, all reaching
        /// the six-argument list overload.
        /// </summary>
        public void EnviarEmail(string titulo, DestinatarioEmail destinatarioEmail, string nomeDestinatarioSaudacao, string texto)
        {
            EnviarEmail(titulo, new List<DestinatarioEmail> { destinatarioEmail }, nomeDestinatarioSaudacao, texto);
        }

        public void EnviarEmail(string titulo, List<DestinatarioEmail> destinatariosEmail, string nomeDestinatarioSaudacao, string texto)
        {
            EnviarEmail(titulo, destinatariosEmail, nomeDestinatarioSaudacao, texto, (List<AnexoEmail>)null);
        }

        public void EnviarEmail(string titulo, DestinatarioEmail destinatarioEmail, string nomeDestinatarioSaudacao, string texto, List<AnexoEmail> anexos)
        {
            EnviarEmail(titulo, new List<DestinatarioEmail> { destinatarioEmail }, nomeDestinatarioSaudacao, texto, anexos);
        }

        public void EnviarEmail(string titulo, List<DestinatarioEmail> destinatariosEmail, string nomeDestinatarioSaudacao, string texto, List<AnexoEmail> anexos)
        {
            EnviarEmail(titulo, destinatariosEmail, nomeDestinatarioSaudacao, texto, string.Empty, anexos);
        }

        public void EnviarEmail(string titulo, DestinatarioEmail destinatarioEmail, string nomeDestinatarioSaudacao, string texto, string textoRodape, List<AnexoEmail> anexos)
        {
            EnviarEmail(titulo, new List<DestinatarioEmail> { destinatarioEmail }, nomeDestinatarioSaudacao, texto, textoRodape, anexos);
        }

        /// <summary>
        /// Builds an error body from texto, optionally adding the session user's client code and
        /// the current stack, then sends it with no greeting name, no footer and no attachments;
        /// the array is copied into a list for the send.
        /// </summary>
        public void EnviarEmailErro(string titulo, DestinatarioEmail[] destinatariosEmail, string texto, bool adicionarStackTrace = true, bool adcionarCodigoCliente = true)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(texto);
            if (adcionarCodigoCliente)
            {
                sb.AppendLine(Environment.NewLine + "Codigo do cliente: " + _db.SessionUser.CodigoCliente.ToString());
            }
            if (adicionarStackTrace)
            {
                // Passing true asks for file and line information where symbols allow; the frames
                // start at this method and are formatted by StackTrace.RetornaTextoStackTrace.
                sb.AppendLine(Environment.NewLine + StackTrace.RetornaTextoStackTrace(new System.Diagnostics.StackTrace(true)
                        .GetFrames()));
            }
            EnviarEmail(titulo, destinatariosEmail.ToList(), string.Empty, sb.ToString());
        }

        public void EnviarEmail(string titulo, List<DestinatarioEmail> destinatariosEmail, string nomeDestinatarioSaudacao, string texto, string textoRodape, List<AnexoEmail> anexos)
        {
            // The client code is read from SessionUserNoAbandon at each send; code 1000 returns
            // before any setting is read, so nothing is sent and no error is raised.
            int codCliente = _db.SessionUserNoAbandon.CodigoCliente;
            if (codCliente == 1000) {
                return;
            }
            string emailPadrao = string.Empty;
            string usuario = string.Empty;
            string senha = string.Empty;
            string smtp = string.Empty;
            // Port 587 is kept unless the configured SMTP value carries its own port.
            int porta = 587;
            bool requerAutenticacao = true;
            string emailConfirmacaoLeitura = string.Empty;
            bool anexoCriptografado = false;

            // Only client code 1651 asks the util sender to encrypt attachments.
            if (codCliente == 1651)
                anexoCriptografado = true;

            if (!string.IsNullOrWhiteSpace(ConfiguracaoEmail.Email))
            {
                emailPadrao = ConfiguracaoEmail.Email;
                usuario = ConfiguracaoEmail.Usuario;
                senha = ConfiguracaoEmail.Senha;
                smtp = ConfiguracaoEmail.SMTP;
                requerAutenticacao = ConfiguracaoEmail.ServidorRequerAutenticacao;
                emailConfirmacaoLeitura = ConfiguracaoEmail.EmailConfirmacaoLeitura;
                // An SMTP value may join host and port with a colon: "host:465" gives smtp "host"
                // and porta 465 through ConversorHelper.Int, while a value without a colon keeps
                // porta at 587.
                string[] parametroSMTP = smtp.Split(':');
                smtp = parametroSMTP[0];
                if (parametroSMTP.Length > 1)
                    porta = ConversorHelper.Int(parametroSMTP[1]);
            }

            // Reached only when the configuration had a blank address; fixed sender settings then
            // replace address, user, password and host, and authentication is turned off, while
            // porta stays 587 and the read-confirmation address stays empty.
            if (string.IsNullOrEmpty(emailPadrao))
            {
                emailPadrao = "mail@mailhost.example";
                usuario = "mail@mailhost.example";
                senha = "<SMTP_PASSWORD>";
                smtp = "smtp.mailhost.example";
                requerAutenticacao = false;
            }

            // The logo is looked for as ~/IMG/LogoMenor_{company}.jpg under the web root, with a
            // null company read as 1 (LogoMenor_1.jpg); if that file is missing, LogoMenor.jpg is
            // used without checking that it exists.
            string logoTipoEmpresaCaminho = _db.Context.Server.MapPath("~/IMG/LogoMenor_" + _codEmpresa.GetValueOrDefault(1).ToString() + ".jpg");

            if (!File.Exists(logoTipoEmpresaCaminho))
                logoTipoEmpresaCaminho = _db.Context.Server.MapPath("~/IMG/LogoMenor.jpg");

            // The util sender's constructor takes the resolved sender, credentials, host, port,
            // auth flag, read-confirmation address and logo path; recipients, texts, attachments
            // and the encryption flag go to its send call.
            Jalritor.Util.UI.Email.Email email = new Jalritor.Util.UI.Email.Email(emailPadrao, usuario, senha, smtp, porta, requerAutenticacao, emailConfirmacaoLeitura, logoTipoEmpresaCaminho);
            email.EnviarEmail(titulo, destinatariosEmail, nomeDestinatarioSaudacao, texto, textoRodape, anexos, anexoCriptografado);
        }

        /// <summary>
        /// Resolves settings for a company and user, defaulting the user to the active user; the
        /// candidate rows are loaded in one query and then searched in memory.
        /// </summary>
        private MV_Email RetornaConfiguracaoEmail(int? codEmpresas, int? codUsuarios, OrigemConfiguracao origemConfiguracao)
        {
            if (!codUsuarios.HasValue)
                codUsuarios = _db.UsuarioAtivo.Cod;

            // PredicateBuilder.True starts an always-true filter that the two And clauses narrow,
            // and AsExpandable lets LinqKit expand the combined expression before Entity Framework
            // translates it; a row qualifies when its company is the given one or null/0, and
            // likewise for its user.
            var tabConfiguracaoFiltro = LinqKit.PredicateBuilder.True<Repositorio.ModelERP.TAB_Configuracao>();

            var tabConfiguracao = _db.TAB_Configuracao.Select(c => c)
                                                      .AsExpandable()
                                                      .Where(tabConfiguracaoFiltro
                                                      .And(x => x.CodEmpresas == codEmpresas || (x.CodEmpresas ?? 0) == 0)
                                                      .And(x => x.CodUsuarios == codUsuarios || (x.CodUsuarios ?? 0) == 0)).ToList();

            // Candidates are tried in this order: company and user, company with no user, user
            // with no company, then neither. A missing row gives an empty MV_Email, so the
            // blank-Email check moves on. For company 5 and user 9, a row with company 5 and user
            // 0 wins over one with company 0 and user 9. If all four are blank, the empty result
            // makes the send use the fixed settings.
            var tabConfiguracaoSaida = RetornaOrigemEmail(tabConfiguracao.FirstOrDefault(x => x.CodEmpresas == codEmpresas && x.CodUsuarios == codUsuarios), origemConfiguracao);

            if (string.IsNullOrWhiteSpace(tabConfiguracaoSaida.Email))
            {
                tabConfiguracaoSaida = RetornaOrigemEmail(tabConfiguracao.FirstOrDefault(x => x.CodEmpresas == codEmpresas && (x.CodUsuarios ?? 0) == 0), origemConfiguracao);
                if (string.IsNullOrWhiteSpace(tabConfiguracaoSaida.Email))
                {
                    tabConfiguracaoSaida = RetornaOrigemEmail(tabConfiguracao.FirstOrDefault(x => (x.CodEmpresas ?? 0) == 0 && x.CodUsuarios == codUsuarios), origemConfiguracao);
                    if (string.IsNullOrWhiteSpace(tabConfiguracaoSaida.Email))
                        tabConfiguracaoSaida = RetornaOrigemEmail(tabConfiguracao.FirstOrDefault(x => (x.CodEmpresas ?? 0) == 0 && (x.CodUsuarios ?? 0) == 0), origemConfiguracao);
                }
            }

            return tabConfiguracaoSaida;
        }

        /// <summary>
        /// Maps one configuration row to MV_Email for the chosen origin; a null row returns an
        /// MV_Email whose strings are null and whose auth flag is false.
        /// </summary>
        private MV_Email RetornaOrigemEmail(Repositorio.ModelERP.TAB_Configuracao tabConfiguracao, OrigemConfiguracao origemConfiguracao, bool retornarPadraoQuandoOrigemSemInformacao = true)
        {
            MV_Email entidadeEmail = new MV_Email();
            string email = string.Empty;
            string emailCopia = string.Empty;
            string usuario = string.Empty;
            string senha = string.Empty;
            bool requerAutenticacao = true;
            string smtp = string.Empty;
            string emailConfirmacaoLeitura = string.Empty;
            string emailMensagem = string.Empty;

            if (tabConfiguracao != null)
            {
                // The read-confirmation address always comes from the row's shared column,
                // whatever the origin.
                emailConfirmacaoLeitura = tabConfiguracao.EmailConfirmacaoLeitura;

                // Each origin reads its own set of columns; only EmailPadrao and EmailOrdemServico
                // set a copy address, and only EmailPadrao sets the message text.
                switch (origemConfiguracao)
                {
                    case OrigemConfiguracao.EmailPadrao:
                        email = tabConfiguracao.Email;
                        emailCopia = tabConfiguracao.EmailPadrao;
                        emailMensagem = tabConfiguracao.EmailMensagem;
                        usuario = tabConfiguracao.Usuario;
                        senha = tabConfiguracao.Senha;
                        smtp = tabConfiguracao.SMTP;
                        requerAutenticacao = tabConfiguracao.ServidorRequerAutenticacao;
                        break;
                    case OrigemConfiguracao.EmailOrdemCompra:
                        email = tabConfiguracao.EmailOrdemCompra;
                        usuario = tabConfiguracao.UsuarioOrdemCompra;
                        senha = tabConfiguracao.SenhaOrdemCompra;
                        smtp = tabConfiguracao.SMTPOrdemCompra;
                        requerAutenticacao = tabConfiguracao.ServidorRequerAutenticacaoOrdemCompra;
                        break;
                    case OrigemConfiguracao.EmailPreVenda:
                        email = tabConfiguracao.EmailPreVenda;
                        usuario = tabConfiguracao.UsuarioPreVenda;
                        senha = tabConfiguracao.SenhaPreVenda;
                        smtp = tabConfiguracao.SMTPPreVenda;
                        requerAutenticacao = tabConfiguracao.ServidorRequerAutenticacaoPreVenda;
                        break;
                    case OrigemConfiguracao.EmailOrdemServico:
                        email = tabConfiguracao.EmailOrdemServico;
                        emailCopia = tabConfiguracao.EmailOrdemServicoCopia;
                        usuario = tabConfiguracao.UsuarioOrdemServico;
                        senha = tabConfiguracao.SenhaOrdemServico;
                        smtp = tabConfiguracao.SMTPOrdemServico;
                        requerAutenticacao = tabConfiguracao.ServidorRequerAutenticacaoOrdemServico;
                        break;
                    case OrigemConfiguracao.EmailMalaDireta:
                        email = tabConfiguracao.EmailMalaDireta;
                        usuario = tabConfiguracao.UsuarioMalaDireta;
                        senha = tabConfiguracao.SenhaMalaDireta;
                        smtp = tabConfiguracao.SMTPMalaDireta;
                        requerAutenticacao = tabConfiguracao.ServidorRequerAutenticacaoMalaDireta;
                        break;
                    case OrigemConfiguracao.EmailBoletos:
                        email = tabConfiguracao.EmailBoletos;
                        usuario = tabConfiguracao.UsuarioBoletos;
                        senha = tabConfiguracao.SenhaBoletos;
                        smtp = tabConfiguracao.SMTPBoletos;
                        requerAutenticacao = tabConfiguracao.ServidorRequerAutenticacaoBoletos;
                        break;
                    case OrigemConfiguracao.EmailRotinasAutomaticas:
                        email = tabConfiguracao.EmailRotinasAutomaticas;
                        usuario = tabConfiguracao.UsuarioRotinasAutomaticas;
                        senha = tabConfiguracao.SenhaRotinasAutomaticas;
                        smtp = tabConfiguracao.SMTPRotinasAutomaticas;
                        // For this origin and for EmailCRM the auth flag goes through
                        // ConversorHelper.Bool, unlike the other origins.
                        requerAutenticacao = ConversorHelper.Bool(tabConfiguracao.ServidorRequerAutenticacaoRotinasAutomaticas);
                        break;
                    case OrigemConfiguracao.EmailCRM:
                        email = tabConfiguracao.EmailCRM;
                        usuario = tabConfiguracao.UsuarioCRM;
                        senha = tabConfiguracao.SenhaCRM;
                        smtp = tabConfiguracao.SMTPCRM;
                        requerAutenticacao = ConversorHelper.Bool(tabConfiguracao.ServidorRequerAutenticacaoCRM);
                        break;
                }

                // With the flag on (the default, and the only value used in this file), an origin
                // with no address falls back to the row's default sender, credentials, host, auth
                // flag and message. emailCopia is not reset, so EmailOrdemServicoCopia survives
                // the fallback. The single & evaluates both operands.
                if (string.IsNullOrEmpty(email) & retornarPadraoQuandoOrigemSemInformacao)
                {
                    email = tabConfiguracao.Email;
                    usuario = tabConfiguracao.Usuario;
                    senha = tabConfiguracao.Senha;
                    smtp = tabConfiguracao.SMTP;
                    requerAutenticacao = tabConfiguracao.ServidorRequerAutenticacao;
                    emailMensagem = tabConfiguracao.EmailMensagem;
                }

                entidadeEmail.Email = email;
                entidadeEmail.EmailCopia = emailCopia;
                entidadeEmail.Usuario = usuario;
                entidadeEmail.Senha = senha;
                entidadeEmail.SMTP = smtp;
                entidadeEmail.ServidorRequerAutenticacao = requerAutenticacao;
                entidadeEmail.EmailConfirmacaoLeitura = emailConfirmacaoLeitura;
                entidadeEmail.EmailMensagem = emailMensagem;
            }

            return entidadeEmail;
        }

        /// <summary>
        /// Selects which column set RetornaOrigemEmail reads; EmailPadrao is the constructor's
        /// default.
        /// </summary>
        public enum OrigemConfiguracao
        {
            EmailPadrao,
            EmailOrdemCompra,
            EmailPreVenda,
            EmailMalaDireta,
            EmailBoletos,
            EmailOrdemServico,
            EmailRotinasAutomaticas,
            EmailCRM
        }

    }
}

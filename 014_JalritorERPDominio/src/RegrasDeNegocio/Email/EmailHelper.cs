/*
 * Sends e-mail through an SMTP account chosen from the TAB_Configuracao table, and gives other
 * code the lookup that finds that configuration. The public EnviarEmail overloads turn one
 * attachment or one address into lists and then call the private EnviarEmail. That method takes
 * the sender and server values from the column group named by Origem, falls back to the general
 * group and then to a built-in sender, picks a logo, and hands everything to Util.UI.Email.Email.
 * RetornaConfiguracaoEmail chooses the configuration row, moving from the most specific company
 * and user match to the least specific.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Email;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Email
{
    public static class EmailHelper
    {
        /// <summary>
        /// Chooses which column group of the configuration supplies address, user, password, server
        /// and authentication flag; EmailPadrao reads the general columns.
        /// </summary>
        public enum Origem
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

        /// <summary>
        /// Método responsável por enviar o email.
        /// </summary>
        /// <param name="db">Base de Dados.</param>
        /// <param name="EmailDestinatario">Destinatário do email.</param>
        /// <param name="Texto">Texto do Email.</param>
        /// <param name="Rodape">Texto do Rodapé.</param>
        /// <param name="Anexos">Lista de arquivos anexados.</param>
        public static void EnviarEmail(DataBaseEntities db, string Titulo, string EmailDestinatario, string NomeDestinatario, string Texto, string Rodape, List<AnexoEmail> Anexos, int? CodEmpresas = null, Origem Origem = Origem.EmailPadrao, bool EnviarDestinatarioComoCopiaOculta = false, int? codUsuarios = null)
        {
            // A null recipient list makes the private method send to EmailDestinatario alone.
            EnviarEmail(db, Titulo, EmailDestinatario, NomeDestinatario, Texto, Rodape, Anexos, null, CodEmpresas, Origem, EnviarDestinatarioComoCopiaOculta, codUsuarios);
        }

        public static void EnviarEmail(DataBaseEntities db, string Titulo, string EmailDestinatario, string NomeDestinatario, string Texto, string Rodape, AnexoEmail Anexo, int? CodEmpresas = null, Origem Origem = Origem.EmailPadrao, bool EnviarDestinatarioComoCopiaOculta = false, int? codUsuarios = null)
        {
            var anexos = new List<AnexoEmail>();

            // The attachment goes into the list only when its Anexo content is not null; otherwise
            // an empty list is sent on.
            if (Anexo.Anexo != null)
                anexos.Add(Anexo);

            EnviarEmail(db, Titulo, EmailDestinatario, NomeDestinatario, Texto, Rodape, anexos, null, CodEmpresas, Origem, EnviarDestinatarioComoCopiaOculta, codUsuarios);

        }

        public static void EnviarEmail(DataBaseEntities db, string Titulo, List<string> VariosDestinatarios, string Texto, string Rodape, List<AnexoEmail> Anexos, int? CodEmpresas = null, Origem Origem = Origem.EmailPadrao, bool EnviarDestinatarioComoCopiaOculta = false)
        {
            // The address and name are left empty because, when VariosDestinatarios is given, the
            // private method sends to that list and ignores EmailDestinatario.
            EnviarEmail(db, Titulo, "", "", Texto, Rodape, Anexos, VariosDestinatarios, CodEmpresas, Origem, EnviarDestinatarioComoCopiaOculta, null);
        }

        public static void EnviarEmail(DataBaseEntities db, string Titulo, List<string> VariosDestinatarios, string Texto, string Rodape, AnexoEmail Anexo, int? CodEmpresas = null, Origem Origem = Origem.EmailPadrao, bool EnviarDestinatarioComoCopiaOculta = false)
        {
            var anexos = new List<AnexoEmail>();

            if (Anexo.Anexo != null)
                anexos.Add(Anexo);

            EnviarEmail(db, Titulo, "", "", Texto, Rodape, anexos, VariosDestinatarios, CodEmpresas, Origem, EnviarDestinatarioComoCopiaOculta, null);

        }


        /// <summary>
        /// Callers reach this only through the public overloads. A null db is replaced by a new
        /// context before the session and configuration are read.
        /// </summary>
        private static void EnviarEmail(DataBaseEntities db, string Titulo, string EmailDestinatario, string NomeDestinatario, string Texto, string Rodape, List<AnexoEmail> Anexos, List<string> VariosDestinatarios = null, int? CodEmpresas = null, Origem Origem = Origem.EmailPadrao, bool EnviarDestinatarioComoCopiaOculta = false, int? codUsuarios = null)
        {
            if (db == null)
                db = new DataBaseEntities();

            // When the session's client code is 1000, the method returns at once: nothing is sent
            // and no error is raised.
            var codCliente = db.SessionUserNoAbandon.CodigoCliente.Int();

            if (codCliente == 1000)
                return;

            // May return null; in that case the switch is skipped and the built-in sender below is
            // used.
            var configuracao = RetornaConfiguracaoEmail(db, CodEmpresas, codUsuarios);

            var emailPadrao = string.Empty;
            var usuario = string.Empty;
            var senha = string.Empty;
            var smtp = string.Empty;
            // Used unless the SMTP value carries its own port after a colon.
            var porta = 587;
            var servidorRequerAutenticacao = true;

            var emailConfirmacaoLeitura = string.Empty;

            var usarAmpLive = false;

            // Only client code 1651 turns this flag on; it is passed unchanged to the final send
            // call.
            if (codCliente == 1651)
                usarAmpLive = true;

            if (configuracao != null)
            {
                // Each case copies one column group. For RotinasAutomaticas and CRM the
                // authentication value goes through Bool() before being assigned.
                switch (Origem)
                {
                    case Origem.EmailPadrao:
                        emailPadrao = configuracao.Email;
                        usuario = configuracao.Usuario;
                        senha = configuracao.Senha;
                        smtp = configuracao.SMTP;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacao;
                        break;
                    case Origem.EmailOrdemCompra:
                        emailPadrao = configuracao.EmailOrdemCompra;
                        usuario = configuracao.UsuarioOrdemCompra;
                        senha = configuracao.SenhaOrdemCompra;
                        smtp = configuracao.SMTPOrdemCompra;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacaoOrdemCompra;
                        break;
                    case Origem.EmailPreVenda:
                        emailPadrao = configuracao.EmailPreVenda;
                        usuario = configuracao.UsuarioPreVenda;
                        senha = configuracao.SenhaPreVenda;
                        smtp = configuracao.SMTPPreVenda;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacaoPreVenda;
                        break;
                    case Origem.EmailOrdemServico:
                        emailPadrao = configuracao.EmailOrdemServico;
                        usuario = configuracao.UsuarioOrdemServico;
                        senha = configuracao.SenhaOrdemServico;
                        smtp = configuracao.SMTPOrdemServico;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacaoOrdemServico;
                        break;
                    case Origem.EmailMalaDireta:
                        emailPadrao = configuracao.EmailMalaDireta;
                        usuario = configuracao.UsuarioMalaDireta;
                        senha = configuracao.SenhaMalaDireta;
                        smtp = configuracao.SMTPMalaDireta;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacaoMalaDireta;
                        break;
                    case Origem.EmailBoletos:
                        emailPadrao = configuracao.EmailBoletos;
                        usuario = configuracao.UsuarioBoletos;
                        senha = configuracao.SenhaBoletos;
                        smtp = configuracao.SMTPBoletos;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacaoBoletos;
                        break;
                    case Origem.EmailRotinasAutomaticas:
                        emailPadrao = configuracao.EmailRotinasAutomaticas;
                        usuario = configuracao.UsuarioRotinasAutomaticas;
                        senha = configuracao.SenhaRotinasAutomaticas;
                        smtp = configuracao.SMTPRotinasAutomaticas;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacaoRotinasAutomaticas.Bool();
                        break;
                    case Origem.EmailCRM:
                        emailPadrao = configuracao.EmailCRM;
                        usuario = configuracao.UsuarioCRM;
                        senha = configuracao.SenhaCRM;
                        smtp = configuracao.SMTPCRM;
                        servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacaoCRM.Bool();
                        break;
                }
                // If the chosen group has no address, all five values are replaced with the
                // general ones together, so a group's user or password is never paired with the
                // general address.
                if (string.IsNullOrEmpty(emailPadrao))
                {
                    emailPadrao = configuracao.Email;
                    usuario = configuracao.Usuario;
                    senha = configuracao.Senha;
                    smtp = configuracao.SMTP;
                    servidorRequerAutenticacao = configuracao.ServidorRequerAutenticacao;
                }

                // The read-confirmation address always comes from the general column, whatever the
                // Origem.
                emailConfirmacaoLeitura = configuracao.EmailConfirmacaoLeitura;
                // A null SMTP becomes empty, so Split still returns one part. For example,
                // "mail.host:465" gives smtp "mail.host" and porta 465, while "mail.host" keeps
                // porta at 587; any parts after the second are ignored.
                var partesSmtp = (smtp ?? string.Empty).Split(':');
                smtp = partesSmtp[0];
                if (partesSmtp.Length > 1)
                    porta = partesSmtp[1].Int();
            }

            // Reached when there is no configuration or the general address is empty too. The
            // built-in sender then applies with authentication off, and emailConfirmacaoLeitura
            // keeps whatever the configuration gave.
            if (string.IsNullOrEmpty(emailPadrao))
            {
                emailPadrao = "noreply@mailer.example";
                usuario = "noreply@mailer.example";
                senha = "SENHA_SMTP_PADRAO";
                smtp = "smtp.mailer.example";
                servidorRequerAutenticacao = false;
            }

            var caminhoBase = db.Context.Server;
            // Uses a per-company logo, with company 1 when none is given; for example, CodEmpresas
            // 3 maps to ~/IMG/LogoMenor_3.jpg. If that file is missing, the shared LogoMenor.jpg
            // is used.
            var logo = caminhoBase.MapPath("~/IMG/LogoMenor_" + (CodEmpresas ?? 1) + ".jpg");
            if (!File.Exists(logo))
                logo = db.Context.Server.MapPath("~/IMG/LogoMenor.jpg");

            // The one recipient, or the several ones when given, each as a blind copy when asked.
            var tipoDestinatario = EnviarDestinatarioComoCopiaOculta ? TipoDestinatario.CopiaOcultaPara : TipoDestinatario.Para;
            var destinatarios = (VariosDestinatarios ?? new List<string> { EmailDestinatario })
                .Select(email => new DestinatarioEmail(email, tipoDestinatario)).ToList();

            // The resolved sender, credentials, server, port, authentication flag, confirmation
            // address and logo path all go into this object; the message content and recipients
            // are passed to its EnviarEmail.
            var mail = new Util.UI.Email.Email(emailPadrao, usuario, senha, smtp, porta, servidorRequerAutenticacao, emailConfirmacaoLeitura, logo);
            mail.EnviarEmail(Titulo, destinatarios, NomeDestinatario, Texto, Rodape, Anexos, usarAmpLive);
        }

        /// <summary>
        /// Returns the first row matching, in order, this company and user, then no company and
        /// this user, then this company and no user, then neither. For example, with company 2 and
        /// user 5 the order is (2,5), (null,5), (2,null), (null,null). Returns null when no step
        /// matches. With codEmpresas null, the first two steps look for the same row, and so do the
        /// last two.
        /// </summary>
        public static TAB_Configuracao RetornaConfiguracaoEmail(DataBaseEntities db, int? codEmpresas = null, int? codUsuarios = null)
        {
            if (db == null)
                db = new DataBaseEntities();

            // With no user given, the active user's code is used, so a row tied to that user can
            // win.
            codUsuarios = codUsuarios ?? db.UsuarioAtivo.Cod;

            // The whole table is loaded once, and all four searches run in memory over this list.
            var configuracoes = db.TAB_Configuracao.ToList();

            var configuracao = configuracoes.FirstOrDefault(x => x.CodEmpresas == codEmpresas && x.CodUsuarios == codUsuarios);

            if (configuracao == null)
            {
                configuracao = configuracoes.FirstOrDefault(x => x.CodEmpresas == null && x.CodUsuarios == codUsuarios);

                if (configuracao == null)
                {
                    configuracao = configuracoes.FirstOrDefault(x => x.CodEmpresas == codEmpresas && x.CodUsuarios == null);
                    if (configuracao == null)
                        configuracao = configuracoes.FirstOrDefault(x => x.CodEmpresas == null && x.CodUsuarios == null);
                }
            }

            return configuracao;
        }
    }
}

/*
 * Sends HTML e-mail over SMTP inside a fixed table layout. The constructor stores sender and
 * server settings and rejects missing ones. EnviarEmail validates recipients and builds a
 * MailMessage, splitting semicolon lists into To, CC and Bcc. It converts each attachment by its
 * runtime type, wraps the markup from MontaEmailHTML in an HTML alternate view with an optional
 * embedded logo, and sends. Failures raised inside the send are rethrown as
 * RegraDeNegocioException carrying the outer and inner messages.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Mail;
using System.IO;
using System.Text;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Util.UI.Email
{
    public class Email
    {

        private string EmailRemetente;
        private string Usuario;
        private string Senha;
        private string Smtp;
        private int Porta;
        private bool ServidorRequerAutenticacao;
        /// <summary>
        /// When non-empty, each message asks for a delivery notification and a read receipt sent to
        /// this address.
        /// </summary>
        private string EmailConfirmacaoLeitura;
        /// <summary>
        /// File path of the header logo; it is embedded only when the file exists and
        /// enviarApenasCorpoEmail is false.
        /// </summary>
        private string CaminhoLogoHeader;
        /// <summary>
        /// Shared by the LinkedResource ContentId and the cid: reference in the img tag, so both
        /// places must use the same value for the logo to render.
        /// </summary>
        private const string LogoHeader = "LogoHeader";
       

        #region DadosEmail
        /// <summary>
        /// Sender, user, password and SMTP host must all be non-empty, or construction throws.
        /// Port, authentication flag, confirmation address and logo path may be zero or empty, and
        /// the password is required even when authentication is off.
        /// </summary>
        public Email(string emailRemetente, string usuario, string senha, string smpt, int porta, bool servidorRequerAutenticacao, string emailConfirmacaoLeitura, string caminhoLogoHeader)
        {
            EmailRemetente = emailRemetente;
            Usuario = usuario;
            Senha = senha;
            Smtp = smpt;
            Porta = porta;
            ServidorRequerAutenticacao = servidorRequerAutenticacao;
            EmailConfirmacaoLeitura = emailConfirmacaoLeitura;
            CaminhoLogoHeader = caminhoLogoHeader;

            if (string.IsNullOrEmpty(EmailRemetente) || string.IsNullOrEmpty(Usuario) || string.IsNullOrEmpty(Senha) || string.IsNullOrEmpty(Smtp))
            {
                throw new RegraDeNegocioException("Não é possível enviar o e-mail porque não foi configurado corretamente o configurador de e-mail.");
            }
        }
        #endregion

        public void EnviarEmail(string titulo, List<DestinatarioEmail> destinatariosEmail, string nomeDestinatarioSaudacao, string texto, string textoRodape, List<AnexoEmail> anexos = null, bool enviarApenasCorpoEmail = false)
        {
            // This check runs outside the try, so its exception reaches the caller unwrapped. It
            // rejects a null or empty list or any entry whose Email is exactly empty; an entry
            // with a null Email passes here and then fails in Split inside the try.
            if (destinatariosEmail == null || destinatariosEmail.Count == 0 || destinatariosEmail.Where(x => x.Email == string.Empty).Any())
                throw new RegraDeNegocioException("E-mail não enviado porque o destinatário não foi informado.");

            try
            {
                var email = new MailMessage();
                email.From = new MailAddress(EmailRemetente);


                foreach (var destinatario in destinatariosEmail)
                {
                    // One entry may hold several addresses: "a@x; b@y;" splits into "a@x", " b@y"
                    // and "", the empty part is skipped and " b@y" is trimmed.
                    var emails = destinatario.Email.Split(';');

                    for (int i = 0; i < emails.Length; i++)
                    {
                        if (string.IsNullOrWhiteSpace(emails[i]))
                            continue;

                        // Removes line breaks inside the address as well as at its ends; a
                        // malformed result makes MailAddress throw, and the catch below wraps that
                        // exception.
                        emails[i] = emails[i].Trim().Replace(Environment.NewLine, string.Empty).Replace("\r\n", string.Empty).Replace("\n", string.Empty).Replace("\r", string.Empty);

                        // The entry's type picks the address collection; any other
                        // TipoDestinatario value drops the address without error.
                        switch (destinatario.TipoDestinatario)
                        {
                            case TipoDestinatario.Para:
                                email.To.Add(new MailAddress(emails[i]));
                                break;
                            case TipoDestinatario.CopiaPara:
                                email.CC.Add(new MailAddress(emails[i]));
                                break;
                            case TipoDestinatario.CopiaOcultaPara:
                                email.Bcc.Add(new MailAddress(emails[i]));
                                break;
                            default:
                                break;
                        }
                    }
                }

                if (!string.IsNullOrEmpty(EmailConfirmacaoLeitura))
                {
                    email.DeliveryNotificationOptions = DeliveryNotificationOptions.OnSuccess;
                    email.Headers.Add("Disposition-Notification-To", EmailConfirmacaoLeitura);
                }

                email.Subject = titulo;
                email.IsBodyHtml = true;
                email.Priority = System.Net.Mail.MailPriority.Normal;

                if (anexos != null && anexos.Count > 0)
                {
                    MemoryStream ms;
                    string tipoAnexo = "";
                    string nomeAnexo = "";
                    // nomeAnexo is reused on each pass. The unnamed counter is shared by report
                    // and byte attachments, so unnamed ones are numbered Anexo_001, Anexo_002 in
                    // list order whatever their type.
                    int qtdAnexosSemNome = 0;

                    foreach(var anexoEmail in anexos)
                    {
                        // Dispatch uses the upper-cased short type name: "REPORTVIEWER" for a
                        // ReportViewer, "BYTE[]" for a byte array, and anything else is treated as
                        // a file path.
                        tipoAnexo = anexoEmail.Anexo.GetType().Name.ToUpper();

                        if(tipoAnexo.Equals("REPORTVIEWER")) //Esse nome foi retornado testando o 'anexo.GetType().Name'
                        {
                            var viewer = (Microsoft.Reporting.WebForms.ReportViewer)anexoEmail.Anexo;
                            string mimeType, encoding, filenameExtension;
                            Microsoft.Reporting.WebForms.Warning[] warnings;
                            string[] streams;
                            // Renders the local report to PDF bytes; the out values are not used
                            // afterwards.
                            byte[] relatorio = viewer.LocalReport.Render("PDF", null, out mimeType, out encoding, out filenameExtension, out streams, out warnings);

                            // Name priority is the caller's NomeAnexo, then the report's
                            // DisplayName, then the counter; a third unnamed attachment becomes
                            // Anexo_003.
                            if(string.IsNullOrWhiteSpace(anexoEmail.NomeAnexo))
                            {
                                if(!string.IsNullOrWhiteSpace(viewer.LocalReport.DisplayName))
                                    nomeAnexo = viewer.LocalReport.DisplayName;
                                else
                                {
                                    qtdAnexosSemNome++;
                                    nomeAnexo = string.Format("Anexo_{0}", qtdAnexosSemNome.ToString().PadLeft(3, '0'));
                                }
                            }
                            else
                                nomeAnexo = anexoEmail.NomeAnexo;

                            // Adds .pdf only when the name has no dot, so "Relatorio" becomes
                            // "Relatorio.pdf" while "Relatorio v1.2" is kept unchanged.
                            if(!nomeAnexo.Contains("."))
                                nomeAnexo = string.Format("{0}.pdf", nomeAnexo.Trim());

                            // The stream stays open because the Attachment reads it when the
                            // message is sent; disposing the message releases it.
                            ms = new MemoryStream(relatorio);
                            email.Attachments.Add(new Attachment(ms, nomeAnexo, "application/pdf"));
                            
                        }
                        else if(tipoAnexo.Equals("BYTE[]"))
                        {
                            var arquivo = (byte[])anexoEmail.Anexo;
                            // Extension and MIME type are derived from the file content. If either
                            // comes back empty, the whole block is skipped and the file is not
                            // attached.
                            var infosArquivo = ArquivosHelper.RetornaExtensaoMimeType(arquivo);

                            if(!string.IsNullOrEmpty(infosArquivo.Item1) && !string.IsNullOrEmpty(infosArquivo.Item2))
                            {
                                // Plain text that CSVHelper recognises as CSV is relabelled
                                // csv/text/csv, so it also passes through AdicionaBOM below.
                                if (infosArquivo.Item1 == "txt" && infosArquivo.Item2 == "text/plain" && CSVHelper.VerificaArquivoCSV(arquivo))
                                {
                                    infosArquivo = new Tuple<string, string>("csv", "text/csv");
                                }
                                if (infosArquivo.Item1 == "csv" && infosArquivo.Item2 == "text/csv")
                                {
                                    arquivo = CSVHelper.AdicionaBOM(arquivo);
                                }
                                    if (string.IsNullOrWhiteSpace(anexoEmail.NomeAnexo))
                                    {
                                        qtdAnexosSemNome++;
                                        nomeAnexo = string.Format("Anexo_{0}.{1}", qtdAnexosSemNome.ToString().PadLeft(3, '0'), infosArquivo.Item1);
                                    }
                                    else
                                    {
                                        // The extension comes from the detected content, not the
                                        // caller's name: the name is cut at its first dot and the
                                        // detected extension is appended, so "dados.xls" holding
                                        // CSV text becomes "dados.csv".
                                        if (anexoEmail.NomeAnexo.Contains("."))
                                            nomeAnexo = TextoHelper.Substring(anexoEmail.NomeAnexo, 0, anexoEmail.NomeAnexo.IndexOf('.'));
                                        else
                                            nomeAnexo = anexoEmail.NomeAnexo;
                                        
                                        nomeAnexo = string.Format("{0}.{1}", nomeAnexo.Trim(), infosArquivo.Item1);
                                    }
                                    ms = new MemoryStream(arquivo);
                                    email.Attachments.Add(new Attachment(ms, nomeAnexo, infosArquivo.Item2));
                                   
                            }
                        }
                        else //O restante dos itens são os caminhos para os arquivos (string)
                        {
                            // Attachment opens the file at this path; a missing file throws, and
                            // the catch below wraps that exception.
                            email.Attachments.Add(new Attachment(anexoEmail.Anexo.ToString()));
                        }
                    }
                }

                //Seta o HTML do corpo do e-mail
                var htmlView = AlternateView.CreateAlternateViewFromString(MontaEmailHTML(nomeDestinatarioSaudacao, titulo, texto, textoRodape, enviarApenasCorpoEmail), Encoding.UTF8, "text/html");

                //Carrega a logo do email do header
                if (!enviarApenasCorpoEmail && !string.IsNullOrEmpty(CaminhoLogoHeader) && File.Exists(CaminhoLogoHeader))
                {
                    // The logo goes into the HTML view as a linked resource matched by ContentId
                    // and is also added as an ordinary attachment.
                    LinkedResource logoHeader = new LinkedResource(CaminhoLogoHeader);
                    logoHeader.ContentId = LogoHeader;
                    htmlView.LinkedResources.Add(logoHeader);
                    email.Attachments.Add(new Attachment(CaminhoLogoHeader, logoHeader.ContentType));
                }

                // The message has no plain Body; this HTML view carries all the content.
                email.AlternateViews.Add(htmlView);

                //Configuração do SMTP
                if (Porta == 0)
                    Porta = 587;

                // A port of 0 was replaced with 587 just above, and the field keeps 587 for later
                // calls on the same instance.
                var smtp = new SmtpClient(Smtp, Porta);
                // Credentials are sent only when the server requires authentication, which also
                // turns on SSL below.
                smtp.UseDefaultCredentials = false;
                var cred = new NetworkCredential();
                cred.UserName = Usuario;
                cred.Password = Senha;
                smtp.Credentials = ServidorRequerAutenticacao ? cred : null;

                
                if(ServidorRequerAutenticacao)
                {
                    smtp.EnableSsl = true;
                }
                smtp.Send(email);
                // Dispose releases the attachment streams and linked resources; it is reached only
                // after a successful Send.
                email.Dispose();
            }
            catch (Exception ex)
            {
                // The result is the outer message, a space, then the inner message when one
                // exists; deeper inner exceptions are not included.
                throw new RegraDeNegocioException(ex.InnerException != null ? ex.Message + " " + ex.InnerException.Message : ex.Message);
            }
        }

        /// <summary>
        /// Builds the message as nested tables with inline styles. titulo, texto and textoRodape
        /// are inserted verbatim, so any HTML markup in them renders. A non-empty name becomes "Olá
        /// " plus the name, and an empty name leaves the greeting span empty.
        /// </summary>
        private string MontaEmailHTML(string nomeDestinatarioSaudacao, string titulo, string texto, string textoRodape, bool enviarApenasCorpoEmail)
        {
            if (!string.IsNullOrEmpty(nomeDestinatarioSaudacao))
            {
                nomeDestinatarioSaudacao = "Olá " + nomeDestinatarioSaudacao;
            }

            // Spacer paragraph repeated throughout the layout to add vertical gaps.
            var quebraLinha = @"<p style='line-height: 150%; margin: 0;'><span>&nbsp;</span></p>";

            var html = new StringBuilder();

            html.Append(@"<table border='0' cellpadding='0' cellspacing='0' style='font-family: Helvetica, sans-serif; font-size: 12px; color: #333; background-color: #EAF0F6; line-height: 1; width: 100%;'> ");
            html.AppendLine(@"<tr> ");
            html.AppendLine(@"   <td> ");
            html.AppendLine(quebraLinha);
            html.AppendLine(quebraLinha);
            html.AppendLine(quebraLinha);
            html.AppendLine(quebraLinha);
            html.AppendLine(@"       <table align='center' border='0' cellpadding='0' cellspacing='0' style='margin: auto;'> ");
            html.AppendLine(@"           <tr> ");
            html.AppendLine(@"               <td> ");
            html.AppendLine(@"                   <table border='0' cellpadding='0' cellspacing='0' style='background-color: #ffffff; width: 750px; border-radius: 2px; padding: 20px;'> ");
            html.AppendLine(@"                       <tr> ");
            html.AppendLine(@"                           <td> ");
            html.AppendLine(@"                               <table border='0' cellpadding='0' cellspacing='0' style='width: 100%; vertical-align: middle'> ");
            html.AppendLine(@"                                   <tr> ");
            html.AppendLine(@"                                       <td> ");
            html.AppendLine(@"                                           <span style='font-size: 16.5pt; line-height: 150%; font-family: Arial,sans-serif; font-weight: 700; color: #444444;'>" + nomeDestinatarioSaudacao + @"</span>  ");
            html.AppendLine(@"                                       </td> ");
            // The logo cell appears only in the full layout; its cid: source must match the
            // ContentId set in EnviarEmail.
            if (!enviarApenasCorpoEmail)
            {
                html.AppendLine(@"                                    <td width='100' height='60'> ");
                html.AppendLine(@"                                       <img border='0' style='border: 0; float: right; max-width: 150px; max-height: 60px;' src='cid:" + LogoHeader + @"' /> ");
                html.AppendLine(@"                                    </td> ");
            }
            html.AppendLine(@"                                   </tr> ");
            html.AppendLine(@"                               </table> ");
            html.AppendLine(@"                           </td> ");
            html.AppendLine(@"                       </tr> ");
            html.AppendLine(@"                       <tr> ");
            html.AppendLine(@"                           <td> ");
            html.AppendLine(quebraLinha);
            html.AppendLine(quebraLinha);
            html.AppendLine(@"                               <table border='0' cellpadding='0' cellspacing='0' style='width: 100%;'> ");
            html.AppendLine(@"                                   <tr> ");
            html.AppendLine(@"                                       <td style='font-size: 12.5pt; font-weight: 700;'> ");
            html.AppendLine(titulo);
            html.AppendLine(@"                                       </td> ");
            html.AppendLine(@"                                   </tr> ");
            html.AppendLine(@"                                   <tr> ");
            html.AppendLine(@"                                       <td style='font-size: 12.5pt;'> ");
            html.AppendLine(quebraLinha);
            html.AppendLine(quebraLinha);
            html.AppendLine(texto);
            html.AppendLine(@"                                       </td> ");
            html.AppendLine(@"                                   </tr> ");
            // The footer row is emitted only when textoRodape is non-empty.
            if (!string.IsNullOrEmpty(textoRodape))
            {
                html.AppendLine(@"                               <tr> ");
                html.AppendLine(@"                                   <td style='font-size: 9pt;'> ");
                html.AppendLine(quebraLinha);
                html.AppendLine(quebraLinha);
                html.AppendLine(textoRodape);
                html.AppendLine(@"                                   </td> ");
                html.AppendLine(@"                               </tr> ");
            }
            html.AppendLine(@"                               </table> ");
            html.AppendLine(quebraLinha);
            html.AppendLine(quebraLinha);
            html.AppendLine(@"                           </td> ");
            html.AppendLine(@"                       </tr> ");
            html.AppendLine(@"                   </table> ");
            html.AppendLine(@"               </td> ");
            html.AppendLine(@"           </tr> ");
            html.AppendLine(@"           <tr> ");
            html.AppendLine(@"               <td> ");
            // The fixed notice and company line below are appended in both modes, including when
            // enviarApenasCorpoEmail is true.
            html.AppendLine(@"                   <table border='0' cellpadding='0' cellspacing='0' style='width: 100%; margin-top: 25px; margin-bottom: 25px; text-align: center;'> ");
            html.AppendLine(@"                       <tr> ");
            html.AppendLine(@"                          <td> ");
            html.AppendLine(@"                             Caso você não tenha se cadastrado, é possível que alguém esteja usando o seu email indevidamente,<br> ");
            html.AppendLine(@"                             ou se você não quer mais receber e-mails como este, entre em contato. ");
            html.AppendLine(@"                           </td> ");
            html.AppendLine(@"                       </tr> ");
            html.AppendLine(@"                   </table> ");
            html.AppendLine(@"               </td> ");
            html.AppendLine(@"           </tr> ");
            html.AppendLine(@"           <tr> ");
            html.AppendLine(@"               <td> ");
            html.AppendLine(@"                   <table border='0' cellpadding='0' cellspacing='0' style='width: 100%; border: 0px; text-align: center;'> ");
            html.AppendLine(@"                       <tr> ");
            html.AppendLine(@"                           <td> ");
            html.AppendLine(@"                                EMPRESA&nbsp;&nbsp;&nbsp;&nbsp;|&nbsp;&nbsp;&nbsp;&nbsp;Tecnologia para evolução dos negócios&nbsp;&nbsp;&nbsp;&nbsp;|&nbsp;&nbsp;&nbsp;&nbsp;www.empresa.example");
            html.AppendLine(@"                           </td> ");
            html.AppendLine(@"                       </tr> ");
            html.AppendLine(@"                   </table> ");
            html.AppendLine(@"               </td> ");
            html.AppendLine(@"           </tr> ");
            html.AppendLine(@"           <tr>");
            html.AppendLine(@"               <td>");
            html.AppendLine(quebraLinha);
            html.AppendLine(quebraLinha);
            html.AppendLine(@"               </td>");
            html.AppendLine(@"           </tr>");
            html.AppendLine(@"       </table> ");
            html.AppendLine(@"   </td> ");
            html.AppendLine(@"</tr> ");
            html.AppendLine(@"</table> ");

            return html.ToString();
        }

    }
}

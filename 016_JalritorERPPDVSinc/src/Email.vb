' Sends an HTML email over SMTP using the account, server and port held in the class's private
' fields. EnviarEmail first checks the recipients and the configuration. It then builds a
' MailMessage with To or Bcc addresses, attachments and an HTML view produced by MontaEmailHTML,
' and sends it with SmtpClient. Any failure along the way reaches the caller as a
' Menssagens.RegraDeNegocioException carrying only the original message. AcceptAllCertifications
' is installed as the certificate check only when servidorRequerAutenticacao is set, which also
' turns on SSL.
Imports System.Net.Mail
Imports Newtonsoft.Json.Linq
Imports Jalritor.Util
Imports System.Net
Imports System.IO
Imports Jalritor.Util.Forms

Public Class Email

    ''' <summary>
    ''' Sender address. This field and the next three text settings must all be non-empty, or
    ''' EnviarEmail refuses to send.
    ''' </summary>
    Private email As String = "mail@empresa.example"
    Private usuario As String = "mail@empresa.example"
    Private senha As String = "SENHA_SMTP_AQUI"
    Private smtp As String = "mail.ita.locamail.com.br"
    ''' <summary>
    ''' Port passed to SmtpClient. A zero value is replaced with 587 on the first EnviarEmail call,
    ''' and the change stays on the instance.
    ''' </summary>
    Private porta As Integer = 587
    ''' <summary>
    ''' This flag only enables SSL and the certificate callback; credentials are attached to the
    ''' client whether it is True or False.
    ''' </summary>
    Private servidorRequerAutenticacao As Boolean = False

    ''' <summary>
    ''' Either EmailDestinatario or VariosDestinatarios must be given, and the list is ignored
    ''' whenever EmailDestinatario is non-empty. All addresses go to Bcc when
    ''' EnviarDestinatarioComoCopiaOculta is True and to To otherwise, never split between the two.
    ''' </summary>
    Public Sub EnviarEmail(Titulo As String, EmailDestinatario As String, NomeDestinatario As String, Texto As String, Rodape As String, Optional Anexos As List(Of AnexoEmail) = Nothing, Optional VariosDestinatarios As List(Of String) = Nothing, Optional EnviarDestinatarioComoCopiaOculta As Boolean = False)
        Try

            ' An empty but non-null list passes this check and leaves the message with no
            ' recipients.
            If String.IsNullOrEmpty(EmailDestinatario) And VariosDestinatarios Is Nothing Then
                Throw New Menssagens.RegraDeNegocioException("Falha ao enviar email. Email do destinatário não informado!.")
            End If

            If (String.IsNullOrEmpty(email) Or String.IsNullOrEmpty(usuario) Or String.IsNullOrEmpty(senha) Or String.IsNullOrEmpty(smtp)) Then
                Throw New Menssagens.RegraDeNegocioException("Para que possa ser enviado e-mail, o configurador de e-mail deve estar configurado corretamente. Verifique!")
            End If

            Dim objMailMsg As New MailMessage

            objMailMsg.From = New MailAddress(email)

            If Not String.IsNullOrEmpty(EmailDestinatario) Then
                Dim destinatarios = EmailDestinatario.Split(";")

                For Each destinatario As String In destinatarios
                    If Not String.IsNullOrEmpty(destinatario) Then
                        If EnviarDestinatarioComoCopiaOculta Then
                            ' Trim drops surrounding spaces and Environment.NewLine removes real
                            ' line breaks. The "\r\n", "\n" and "\r" arguments are literal
                            ' backslash text, because VB strings have no escape sequences. A
                            ' malformed address makes MailAddress throw, which ends the whole
                            ' send.
                            objMailMsg.Bcc.Add(New MailAddress(destinatario.Trim.Replace(Environment.NewLine, String.Empty).Replace("\r\n", String.Empty).Replace("\n", String.Empty).Replace("\r", String.Empty)))
                        Else
                            objMailMsg.To.Add(New MailAddress(destinatario.Trim.Replace(Environment.NewLine, String.Empty).Replace("\r\n", String.Empty).Replace("\n", String.Empty).Replace("\r", String.Empty)))
                        End If
                    End If
                Next
            Else
                ' Each list entry is split on semicolons the same way, so a list item can also
                ' carry several addresses.
                For Each destinatarios In VariosDestinatarios
                    Dim destinatariosDivididoPontoVirgula = destinatarios.Split(";")
                    For Each destinatario As String In destinatariosDivididoPontoVirgula
                        If Not String.IsNullOrEmpty(destinatario) Then
                            If EnviarDestinatarioComoCopiaOculta Then
                                objMailMsg.Bcc.Add(New MailAddress(destinatario.Trim.Replace(Environment.NewLine, String.Empty).Replace("\r\n", String.Empty).Replace("\n", String.Empty).Replace("\r", String.Empty)))
                            Else
                                objMailMsg.To.Add(New MailAddress(destinatario.Trim.Replace(Environment.NewLine, String.Empty).Replace("\r\n", String.Empty).Replace("\n", String.Empty).Replace("\r", String.Empty)))
                            End If
                        End If
                    Next
                Next
            End If

            objMailMsg.Subject = Titulo
            ' Body itself stays empty; the visible content is the UTF-8 text/html alternate view
            ' added further down, built from MontaEmailHTML.
            objMailMsg.IsBodyHtml = True
            objMailMsg.Priority = MailPriority.Normal

            If Not Anexos Is Nothing AndAlso Anexos.Count > 0 Then
                For Each itemDeAnexo As AnexoEmail In Anexos
                    ' The attachment kind decides how Anexo is read. Bytes become an in-memory
                    ' stream named NomeAnexo with MediaType. A path, or any other kind, is passed
                    ' to Attachment as a file name, so NomeAnexo and MediaType are not used for
                    ' those.
                    Select Case itemDeAnexo.TipoAnexo

                        Case TipoAnexo.Bytes
                            ' DirectCast requires Anexo to be a Byte array. Any other object
                            ' raises InvalidCastException, which the outer Catch rewraps.
                            Dim data As New MemoryStream(DirectCast(itemDeAnexo.Anexo, Byte()))
                            objMailMsg.Attachments.Add(New Attachment(data, itemDeAnexo.NomeAnexo, itemDeAnexo.MediaType))
                            Exit Select

                        Case TipoAnexo.CaminhoAnexo
                            objMailMsg.Attachments.Add(New Attachment(itemDeAnexo.Anexo.ToString))
                            Exit Select

                        Case Else
                            objMailMsg.Attachments.Add(New Attachment(itemDeAnexo.Anexo.ToString))
                            Exit Select
                    End Select
                Next
            End If

            Dim objAltVimew As AlternateView
            objAltVimew = AlternateView.CreateAlternateViewFromString(MontaEmailHTML(NomeDestinatario, Titulo, Texto, Rodape), System.Text.Encoding.UTF8, "text/html")
            objMailMsg.AlternateViews.Add(objAltVimew)

            If (porta = 0) Then
                porta = 587
            End If

            Dim objSMTP As SmtpClient
            objSMTP = New SmtpClient(smtp, porta)

            ' Turning off default credentials makes the client use the NetworkCredential built
            ' below from usuario and senha, not the process's Windows account.
            objSMTP.UseDefaultCredentials = False

            Dim objNet As New NetworkCredential()
            objNet.UserName = usuario
            objNet.Password = senha
            objSMTP.Credentials = objNet

            If servidorRequerAutenticacao Then
                objSMTP.EnableSsl = True
                ' ServerCertificateValidationCallback is static, so setting it here changes
                ' certificate checking for every later TLS connection in the process, not only for
                ' this SmtpClient.
                System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf Me.AcceptAllCertifications)
            End If


            objSMTP.Send(objMailMsg)


        Catch ex As Exception
            ' Rewrapping keeps only ex.Message, so callers lose the original exception type and
            ' stack trace. The validation exceptions thrown above are rewrapped the same way.
            Throw New Menssagens.RegraDeNegocioException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when sslPolicyErrors is None, so only certificates whose chain and name
    ''' checks reported no errors are accepted.
    ''' </summary>
    Public Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Builds the message as nested HTML tables with inline styles. A light blue outer band holds a
    ''' centred 750px white card with the greeting, title, text and optional footer, followed by a
    ''' fixed notice, a logo line and a spacing row. The arguments are inserted without HTML
    ''' encoding, so any markup in texto or rodape is rendered.
    ''' </summary>
    Private Function MontaEmailHTML(nomeDestinatario As String, titulo As String, texto As String, rodape As String) As String

        ' An empty name leaves the greeting span empty; a name such as "Ana" becomes "Olá Ana".
        If Not String.IsNullOrEmpty(nomeDestinatario) Then
            nomeDestinatario = "Olá " & nomeDestinatario
        End If

        ' Spacer paragraph holding one non-breaking space. Stacking several adds vertical gaps;
        ' for example, four are placed before the card.
        Dim enter As String = "<p style='line-height: 150%; margin: 0;'><span>" & "&nbsp;" & "</span></p>"
        Dim html As String = ""

        html &= "<table border='0' cellpadding='0' cellspacing='0' style='font-family: Helvetica, sans-serif; font-size: 12px; color: #333; background-color: #EAF0F6; line-height: 1; width: 100%;' "
        html &= "   <tr> "
        html &= "       <td> "
        html &= enter
        html &= enter
        html &= enter
        html &= enter
        html &= "           <table align='center' border='0' cellpadding='0' cellspacing='0' style='margin: auto;'> "
        html &= "               <tr> "
        html &= "                   <td> "
        html &= "                       <table border='0' cellpadding='0' cellspacing='0' style='background-color: #ffffff; width: 750px; border-radius: 2px; padding: 20px;'> "
        html &= "                           <tr> "
        html &= "                               <td> "
        html &= "                                   <table border='0' cellpadding='0' cellspacing='0' style='width: 100%; vertical-align: middle'> "
        html &= "                                       <tr> "
        html &= "                                           <td> "
        html &= "                                               <span style='font-size: 16.5pt; line-height: 150%; font-family: Arial,sans-serif; font-weight: 700; color: #444444;'>" & nomeDestinatario & "</span>  "
        html &= "                                           </td> "
        html &= "                                       </tr> "
        html &= "                                   </table> "
        html &= "                               </td> "
        html &= "                           </tr> "
        html &= "                           <tr> "
        html &= "                               <td> "
        html &= enter
        html &= enter
        html &= "                                  <table border='0' cellpadding='0' cellspacing='0' style='width: 100%;'> "
        html &= "                                      <tr> "
        html &= "                                          <td style='font-size: 12.5pt; font-weight: 700;'> "
        html &= titulo
        html &= "                                          </td> "
        html &= "                                      </tr> "
        html &= "                                      <tr> "
        html &= "                                          <td style='font-size: 10.5pt;'> "
        html &= enter
        html &= enter
        html &= texto
        html &= "                                          </td> "
        html &= "                                      </tr> "

        ' The footer row is added only when rodape has text, so no empty styled row appears
        ' otherwise.
        If Not String.IsNullOrEmpty(rodape) Then
            html &= "                            <tr> "
            html &= "                                 <td style='font-size: 9pt;'> "
            html &= enter
            html &= enter
            html &= rodape
            html &= "                                 </td> "
            html &= "                             </tr> "
        End If

        html &= "                                 </table> "
        html &= enter
        html &= enter
        html &= "                              </td> "
        html &= "                          </tr> "
        html &= "                      </table> "
        html &= "                  </td> "
        html &= "              </tr> "
        html &= "              <tr> "
        html &= "                  <td> "
        html &= "                      <table border='0' cellpadding='0' cellspacing='0' style='width: 100%; margin-top: 25px; margin-bottom: 25px; text-align: center;'> "
        html &= "                          <tr> "
        html &= "                              <td> "
        html &= "                                 Caso você não tenha se cadastrado, é possível que alguém esteja usando o seu email indevidamente,<br> "
        html &= "                                 ou se você não quer mais receber e-mails como este, entre em contato. "
        html &= "                              </td> "
        html &= "                          </tr> "
        html &= "                      </table> "
        html &= "                  </td> "
        html &= "              </tr> "
        html &= "              <tr> "
        html &= "                  <td> "
        html &= "                      <table border='0' cellpadding='0' cellspacing='0' style='width: 100%; border: 0px; text-align: center;'> "
        html &= "                          <tr> "
        html &= "                              <td> "
        html &= "                                  <img border='0' width='100px' style='border: 0px; max-width: 100px;' src='http://www.empresa.example/sistemas/logo.png' />  "
        html &= "                                  &nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
        html &= "                                  Tecnologia para a evolução dos negócios <a href='http://www.empresa.example' target='_blank' >&nbsp;&nbsp;www.empresa.example</a> "
        html &= "                              </td> "
        html &= "                          </tr> "
        html &= "                      </table> "
        html &= "                  </td> "
        html &= "              </tr> "
        html &= "              <tr>"
        html &= "                  <td>"
        html &= enter
        html &= enter
        html &= "                  </td>"
        html &= "              </tr>"
        html &= "          </table> "
        html &= "       </td> "
        html &= "   </tr> "
        html &= "</table> "

        Return html

    End Function

End Class

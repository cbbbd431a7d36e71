' Runs a background thread that keeps scanning a configured folder, loads each file as XML, posts
' its inner XML to a web API with a bearer token, and moves it into an "XMLsImportados" subfolder.
' The status field, toggled by the button, pauses or resumes that loop. Load calls MudaStatus
' once, so the flag starts at False and the loop stays idle until the user clicks Start. Results
' are shown in the msn label through Invoke, and closing the form aborts the thread.
Imports System.IO
Imports System.Threading
Imports Jalritor.Util
Imports Jalritor.Util.API
Imports Jalritor.Util.MensagemException
Imports System.Xml

Public Class frmSigi

    Dim modi As New MOD_Modulo
    Dim mensagem As String
    Dim status As Boolean = True

    Private Sub FrmSigi_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If thread.IsAlive Then
            ' The loop never ends on its own, so closing has to stop it here.
            thread.Abort()
        End If
    End Sub

    Dim thread As Thread
    Private Sub FrmSigi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MudaStatus()
        thread = New Thread(AddressOf LeituraArquivosXML)
        thread.Start()
    End Sub

    Private Sub FrmSigi_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = "PDVSinc"
        NotifyIcon1.BalloonTipTitle = "PDVSinc"
        NotifyIcon1.BalloonTipText = "PDVSinc"
        ' Minimizing hides the form, leaving only the tray icon visible.
        If WindowState = FormWindowState.Minimized Then Hide()
    End Sub

    Private Sub FrmSigi_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Application.Exit()
    End Sub

    Private Sub PicConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        Dim frmConfiguracao As frmConfiguracoes
        If IsNothing(frmConfiguracao) Then
            frmConfiguracao = New frmConfiguracoes
            If frmConfiguracao.ShowDialog = DialogResult.OK Then
                ' Later reads of modi by the loop use this new instance.
                modi = New MOD_Modulo
            End If
            frmConfiguracao.Dispose()
        End If
    End Sub

    Private Sub BtnStatus_Click(sender As Object, e As EventArgs) Handles btnStatus.Click
        MudaStatus()
    End Sub

    Private Sub MudaStatus()
        ' Because status starts True, the call from Load turns it to False.
        status = Not status
        If status Then
            btnStatus.Text = "Stop"
            btnStatus.ForeColor = Color.DarkRed
        Else
            btnStatus.Text = "Start"
            btnStatus.ForeColor = Color.Green
        End If
    End Sub

    Private Sub LeituraArquivosXML()
        Dim xmldocument As New XmlDocument
        Dim SigiOnline As New Comunicacao(modi.Configuracao.UrlSistema, "api/sigiimportacaoxml", String.Empty, "", "")
        SigiOnline = SigiOnline.asAuthenticarionHeaderValue("Bearer", modi.Configuracao.TokenApi)
        ' The name is appended directly, so Diretorio needs a trailing separator: "C:\in\" gives
        ' "C:\in\XMLsImportados".
        Dim pastaArquivosImportados As String = modi.Configuracao.Diretorio & "XMLsImportados"

        Dim setText As New SetTextCallback(AddressOf SetMsn)

        If Not Directory.Exists(pastaArquivosImportados) Then
            Directory.CreateDirectory(pastaArquivosImportados)
        End If
        While True
            ' While paused, the loop keeps spinning and calls DoEvents each pass.
            If Not status Then
                Application.DoEvents()
                Continue While
            End If
            Application.DoEvents()
            Dim arquivosImportados As String()
            ' GetFiles lists only top-level files, so files already moved into the subfolder are
            ' not read again.
            arquivosImportados = Directory.GetFiles(modi.Configuracao.Diretorio)
            If arquivosImportados.Length > 0 Then
                For Each arquivoCSV In arquivosImportados
                    xmldocument = New XmlDocument()
                    Try
                        xmldocument.Load(arquivoCSV)
                        SigiOnline.PostJsonAsync(xmldocument.InnerXml, Nothing)
                        ' The move runs only if loading and posting did not throw, so a failing
                        ' file stays in place and is retried on the next pass. For example,
                        ' "nota.xml" becomes "nota_" plus a 14-digit timestamp plus ".xml".
                        File.Move(arquivoCSV, Path.Combine(pastaArquivosImportados, Path.GetFileName(arquivoCSV).Replace(".xml", "_") & Date.Now.ToString("yyyyMMddHHmmss") & ".xml"))
                        ' Invoke runs SetMsn on the UI thread, which owns the label.
                        Me.Invoke(setText, mensagem + String.Empty)
                    Catch ex As RegraDeNegocioException
                        Me.Invoke(setText, mensagem + ex.Message)
                    Catch ex As RequestException
                        Me.Invoke(setText, mensagem + ex.Message)
                    Catch ex As XmlException
                        Me.Invoke(setText, mensagem + ex.Message)
                    Catch ex As IOException
                        Me.Invoke(setText, mensagem + ex.Message)
                    End Try
                Next
            End If
            Application.DoEvents()
        End While
    End Sub
    Private Sub SetMsn(ByVal mensagem As String)
        msn.Text = mensagem
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Its signature matches SetMsn, so Invoke can pass it one string.
    ''' </summary>
    Delegate Sub SetTextCallback(ByVal texto As String)
End Class

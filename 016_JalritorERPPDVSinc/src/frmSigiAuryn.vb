' A Windows Forms window runs two background jobs on a timer. One job posts each readable XML file
' in a configured folder to an API and moves each file it sent into an archive subfolder; the
' other periodically posts an empty JSON string to a second API. On each Timer1 tick, a job whose
' status flag is on and has no live thread gets a new worker thread, and a live worker whose flag
' is off is aborted. Both workers read settings from modi, report text to the UI thread by
' invoking SetMsn, and end by aborting their own thread. Minimizing hides the window behind the
' tray icon.
Imports System.Xml
Imports Jalritor.Util.API.Exceptions
Imports Newtonsoft.Json
Imports Jalritor.Util
Imports Jalritor.Util.MensagemException

Public Class frmSigiAuryn

    ''' <summary>
    ''' Both workers read their settings from here; it is rebuilt after the settings dialog returns
    ''' OK, so threads started later use the new values.
    ''' </summary>
    Private modi As New MOD_Modulo
    ''' <summary>
    ''' Both flags start True because Load toggles each once, so the form opens with both jobs
    ''' stopped and the buttons reading "Start".
    ''' </summary>
    Private statusSigi As Boolean = True
    Private statusAuryn As Boolean = True
    Private threadSigi As Threading.Thread
    Private threadAuryn As Threading.Thread
    ''' <summary>
    ''' Set to now, so the first second-job post waits one full configured interval after the form
    ''' is created.
    ''' </summary>
    Private dataSincronizacaoAuryn As DateTime = DateTime.Now

    ''' <summary>
    ''' Live workers are aborted so a foreground worker thread does not outlive the window.
    ''' </summary>
    Private Sub FrmSigi_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        If threadSigi IsNot Nothing Then
            If threadSigi.IsAlive Then
                threadSigi.Abort()
            End If
        End If

        If threadAuryn IsNot Nothing Then
            If threadAuryn.IsAlive Then
                threadAuryn.Abort()
            End If
        End If

    End Sub

    Private Sub FrmSigi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MudaStatusSigi()
        MudaStatusAuryn()
    End Sub

    Private Sub FrmSigi_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Every resize shows the tray icon, but only minimizing hides the window.
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Text
        NotifyIcon1.BalloonTipTitle = Text
        NotifyIcon1.BalloonTipText = Text

        If WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    Private Sub FrmECommerces_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.DoubleClick

        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If

        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True

    End Sub

    Private Sub FrmSigi_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Application.Exit()
    End Sub

    Private Sub PicConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click

        Dim configuracao As frmConfiguracoes

        If Not IsNothing(configuracao) Then
            Exit Sub
        End If

        configuracao = New frmConfiguracoes
        If configuracao.ShowDialog() = DialogResult.OK Then
            modi = New MOD_Modulo
        End If
        configuracao.Dispose()

    End Sub

    Private Sub BtnStatusSIGI_Click(sender As Object, e As EventArgs) Handles btnStatusSIGI.Click
        MudaStatusSigi()
    End Sub

    Private Sub BtnStatusAURYN_Click(sender As Object, e As EventArgs) Handles btnStatusAURYN.Click
        MudaStatusAuryn()
    End Sub

    ''' <summary>
    ''' The timer is disabled while the tick runs so ticks cannot overlap. Workers abort themselves
    ''' after one pass, so each tick after a finished pass starts a fresh one.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Timer1.Enabled = False

        If statusSigi Then
            If threadSigi Is Nothing OrElse Not threadSigi.IsAlive Then
                threadSigi = New Threading.Thread(AddressOf LeituraArquivosXMLSigi)
                threadSigi.Start()
            End If
        Else
            If threadSigi IsNot Nothing Then
                If threadSigi.IsAlive Then
                    threadSigi.Abort()
                End If
            End If
        End If

        If statusAuryn Then
            If threadAuryn Is Nothing OrElse Not threadAuryn.IsAlive Then
                threadAuryn = New Threading.Thread(AddressOf IntegracaoAuryn)
                threadAuryn.Start()
            End If
        Else
            If threadAuryn IsNot Nothing Then
                If threadAuryn.IsAlive Then
                    threadAuryn.Abort()
                End If
            End If
        End If

        Timer1.Enabled = True

    End Sub

    Private Sub MudaStatusSigi()

        statusSigi = Not statusSigi
        If statusSigi Then
            btnStatusSIGI.Text = "Stop SIGI"
            btnStatusSIGI.ForeColor = Color.DarkRed
        Else
            btnStatusSIGI.Text = "Start SIGI"
            btnStatusSIGI.ForeColor = Color.Green
        End If

    End Sub

    Private Sub LeituraArquivosXMLSigi()

        Dim xmlNodeArquivo As New XmlDocument
        Dim comunicacaoAPI As Jalritor.Util.API.Comunicacao
        comunicacaoAPI = New Jalritor.Util.API.Comunicacao(modi.Configuracao.UrlSistema, "api/sigiimportacaoxml", "")
        comunicacaoAPI = comunicacaoAPI.asAuthenticarionHeaderValue("Bearer", modi.Configuracao.TokenApi)

        ' Diretorio is concatenated without a separator, so it must end with one: "C:\in\" gives
        ' "C:\in\XMLsImportados".
        Dim diretorioImportados As String = modi.Configuracao.Diretorio & "XMLsImportados"
        Dim msn As New SetTextCallback(AddressOf SetMsn)

        If Not IO.Directory.Exists(diretorioImportados) Then
            IO.Directory.CreateDirectory(diretorioImportados)
        End If

        Application.DoEvents()

        ' Only the top folder is listed, so the archive subfolder is never rescanned; files of any
        ' extension are tried, and ones that fail to load are reported.
        Dim filesXml As String() = IO.Directory.GetFiles(modi.Configuracao.Diretorio)
        If filesXml.Length > 0 Then
            For Each file In filesXml

                ' Files still locked by another process are skipped and retried on a later pass.
                If ArquivosHelper.ArquivoSendoUsado(New IO.FileInfo(file)) Then
                    Continue For
                End If

                Try
                    xmlNodeArquivo = New XmlDocument
                    xmlNodeArquivo.Load(file)
                Catch ex As Exception
                    ' An unreadable file stays in place and is reported again on every pass.
                    Me.Invoke(msn, String.Format("Não é possível importar o arquivo {0}, seu conteúdo é inválido.", file))
                    Continue For
                End Try

                Try

                    'Sigi
                    comunicacaoAPI.PostJsonAsync(xmlNodeArquivo.InnerXml, Nothing)

                    ' "nota.xml" becomes "nota_" plus a yyyyMMddHHmmssfff timestamp plus ".xml".
                    ' The milliseconds keep repeated names apart; the replacement only matches
                    ' lowercase ".xml".
                    IO.File.Move(file, IO.Path.Combine(diretorioImportados, IO.Path.GetFileName(file).Replace(".xml", "_") + DateTime.Now.ToString("yyyyMMddHHmmssfff") & ".xml"))

                    ' An empty message clears the label after a successful file.
                    Me.Invoke(msn, String.Empty)

                Catch ex As RegraDeNegocioException
                    Me.Invoke(msn, ex.Message)
                Catch ex As RequestException
                    Me.Invoke(msn, ex.Message)
                Catch ex As Threading.ThreadAbortException
                Catch ex As Exception
                    ' Other errors show their message; the file stays and is retried.
                    Dim texto As String = ex.Message
                    Me.Invoke(msn, texto)
                End Try

            Next
        End If

        Application.DoEvents()
        ' Aborting raises ThreadAbortException on this thread, ending the pass; the next tick sees
        ' it dead and starts another.
        threadSigi.Abort()

    End Sub

    Private Sub MudaStatusAuryn()

        statusAuryn = Not statusAuryn
        If statusAuryn Then
            btnStatusAURYN.Text = "Stop AURYN"
            btnStatusAURYN.ForeColor = Color.DarkRed
        Else
            btnStatusAURYN.Text = "Start AURYN"
            btnStatusAURYN.ForeColor = Color.Green
        End If

    End Sub

    Private Sub IntegracaoAuryn()

        Dim msn As New SetTextCallback(AddressOf SetMsn)

        Try

            ' With a 5-minute interval and a last run at 10:00, a tick at 10:03 only sleeps one
            ' second and ends, so the timer keeps retrying until 10:05.
            If dataSincronizacaoAuryn.AddMinutes(modi.RetornaZero(modi.Configuracao.IntervaloMinutos)) > DateTime.Now Then
                Threading.Thread.Sleep(1000)
                threadAuryn.Abort()
                Exit Sub
            End If

            ' The timestamp is set before the call as well, so a failing post still waits a full
            ' interval before retrying.
            dataSincronizacaoAuryn = DateTime.Now
            Dim comunicacaoAPI As New Jalritor.Util.API.Comunicacao(modi.Configuracao.UrlSistemaAuryn, "api/aurynimportacao", "")
            comunicacaoAPI = comunicacaoAPI.asAuthenticarionHeaderValue("Bearer", modi.Configuracao.TokenApiAuryn)
            ' 30 * 60 is 1800, a long allowance for the import call.
            comunicacaoAPI = comunicacaoAPI.asTimeOut(30 * 60)
            ' Serializing an empty string yields the JSON literal "", used as the request body.
            Dim json As String = JsonConvert.SerializeObject("")
            comunicacaoAPI.PostJsonAsync(json, Nothing)
            dataSincronizacaoAuryn = DateTime.Now

            Me.Invoke(msn, "Integrado com sucesso.")
        Catch ex As RegraDeNegocioException
            Me.Invoke(msn, ex.Message)
        Catch ex As RequestException
            Me.Invoke(msn, ex.Message)
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            Me.Invoke(msn, ex.Message)
        End Try

        threadAuryn.Abort()

    End Sub

#Region "Multi Thread"
    ''' <summary>
    ''' Workers pass this delegate to Invoke so the label is only changed on the UI thread.
    ''' </summary>
    Delegate Sub SetTextCallback(ByVal texto As String)

    Private Sub SetMsn(ByVal [mensagem] As String)
        msn.Text = [mensagem]
        Application.DoEvents()
    End Sub
#End Region

End Class

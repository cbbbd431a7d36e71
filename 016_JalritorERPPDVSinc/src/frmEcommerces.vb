' Runs a window that sends e-commerce integration settings to a remote API on a timer and shows a
' running log. On load, the configuration in modi decides whether syncing starts and sets the
' timer interval in minutes. Each tick or a Sincronizar click calls MandaIntegrar, which
' serializes every configured e-commerce entry and posts it with a bearer token. The shared status
' flag gates ticks, and each step writes through LogHelper before CarregaLogs refreshes the log
' box and error counter. Minimizing hides the window behind the notify icon, and closing it ends
' the application.
Imports Jalritor.Util.API
Imports Newtonsoft.Json
Imports Jalritor.ERP.PDVSinc.Entidades

Public Class frmECommerces

    ''' <summary>
    ''' Shape of each JSON array element posted to the API, with the semicolon-separated status text
    ''' turned into a list.
    ''' </summary>
    Private Class ConfiguracaoEcommerce
        Public Property Cod As Integer
        Public Property StatusPedidoIntegrar As List(Of String)
        Public Property IntegrarPedidos As Boolean
        Public Property IntegrarProdutos As Boolean
        Public Property DiasSincronizacaoPedidos As Integer
    End Class
    ''' <summary>
    ''' Holds the loaded configuration and is replaced with a new instance after the settings dialog
    ''' returns OK, so later runs see the saved values.
    ''' </summary>
    Dim modi As New MOD_Modulo
    Dim LogHelper As New LogHelper
    ''' <summary>
    ''' True means timer ticks integrate, and false means they only log that the synchronizer is
    ''' stopped.
    ''' </summary>
    Dim status As Boolean = True

#Region "Form"
    Private Sub FrmECommerces_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' MudaStatus inverts the flag right after this check. With both token and URL set, False
        ' becomes True and syncing starts. With either missing, True becomes False and syncing
        ' stays stopped.
        If Not String.IsNullOrEmpty(modi.Configuracao.TokenApi) And Not String.IsNullOrEmpty(modi.Configuracao.UrlSistema) Then
            status = False
        End If
        MudaStatus()
        ' The timer counts milliseconds, so 5 minutes becomes 5 * 60000 = 300000.
        If modi.RetornaZero(modi.Configuracao.IntervaloMinutos) > 0 Then tmrExecucao.Interval = modi.RetornaZero(modi.Configuracao.IntervaloMinutos) * 60000
        tmrExecucao.Enabled = modi.RetornaZero(modi.Configuracao.IntervaloMinutos) > 0
    End Sub
    Private Sub FrmECommerces_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        NotifyIcon1.Visible = True
        NotifyIcon1.Text = Me.Text
        NotifyIcon1.BalloonTipTitle = Me.Text
        NotifyIcon1.BalloonTipText = Me.Text
        ' Minimizing hides the window entirely and leaves only the tray icon.
        If Me.WindowState = FormWindowState.Minimized Then Me.Hide()
    End Sub
    Private Sub FrmECommerces_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.DoubleClick
        If Me.WindowState = FormWindowState.Minimized Then Show()
        NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub
    Private Sub FrmECommerces_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Application.Exit()
    End Sub

#End Region

#Region "Funcao"
    Private Sub PicConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        Dim frm As frmConfiguracoes
        If IsNothing(frm) Then
            frm = New frmConfiguracoes
            If frm.ShowDialog = DialogResult.OK Then
                modi = New MOD_Modulo
                ' The colon runs both statements under the If, so the timer is only switched on
                ' when the interval is positive.
                If modi.RetornaZero(modi.Configuracao.IntervaloMinutos) > 0 Then tmrExecucao.Interval = modi.RetornaZero(modi.Configuracao.IntervaloMinutos) * 60000 : tmrExecucao.Enabled = True
            End If
            frm.Dispose()
        End If
    End Sub
    Private Sub tmrExecucao_Tick(sender As Object, e As EventArgs) Handles tmrExecucao.Tick
        ' The timer is switched off while work runs, because DoEvents inside MandaIntegrar could
        ' otherwise let another Tick start a second integration. Switching it back on also
        ' restarts the interval count.
        tmrExecucao.Enabled = False
        If status Then
            MandaIntegrar()
        Else
            LogHelper.Salvar("Sincronizar", "Sincronizador parado.")
            CarregaLogs()
        End If
        tmrExecucao.Enabled = True
    End Sub
    Private Sub BtnStatus_Click(sender As Object, e As EventArgs) Handles btnStatus.Click
        MudaStatus()
    End Sub
    Private Sub MudaStatus()
        status = Not status
        If status Then
            btnStatus.Text = "Parar"
            btnStatus.ForeColor = Color.DarkRed
            LogHelper.Salvar("Sincronizar", "Sincronizador Iniciado.")
            CarregaLogsTodos()
        Else
            btnStatus.Text = "Iniciar"
            btnStatus.ForeColor = Color.Green
            LogHelper.Salvar("Sincronizar", "Sincronizador parado.")
            CarregaLogsTodos()
        End If
    End Sub
    Private Sub MandaIntegrar()
        Try
            LogHelper.Salvar("Integrar", "Integrando...")
            CarregaLogs()
            ' Lets the log box repaint with "Integrando..." before the request is built.
            System.Windows.Forms.Application.DoEvents()

            Dim api As New Comunicacao(modi.Configuracao.UrlSistema, "api/v2/IntegracaoECommerce", "")
            api = api.asAuthenticarionHeaderValue("Bearer", modi.Configuracao.TokenApi).asTimeOut(600)

            Dim configuracoesECommerce As New List(Of ConfiguracaoEcommerce)
            Dim arquivos As New List(Of String)

            For Each item In modi.Configuracao.ConfiguracoesECommerce
                configuracoesECommerce.Add(New ConfiguracaoEcommerce() With {
                                           .Cod = item.Cod,
                                           .IntegrarPedidos = item.IntegrarPedidos,
                                           .IntegrarProdutos = item.IntegrarProdutos,
                                           .StatusPedidoIntegrar = item.StatusPedidoIntegrar.Split(";"c).ToList(),
                                           .DiasSincronizacaoPedidos = item.DiasSincronizacaoPedidos
                                           })
            Next

            Dim json = JsonConvert.SerializeObject(configuracoesECommerce)

            api.PostJsonAsync(json, Nothing)

            LogHelper.Salvar("Integrar", "Sincronização realizada com sucesso.")
            CarregaLogs()
        Catch ex As Exception
            ' This exact server message counts as a success, so it is logged as a normal sync, not
            ' as an error.
            If ex.Message.Equals("Não há novos pedidos para serem sincronizados.") Then
                LogHelper.Salvar("Integrar", "Sincronização realizada com sucesso.")
                CarregaLogs()
            Else
                ' Shows the error in the tray balloon for 10000 ms, so it is seen even when the
                ' window is hidden.
                NotifyIcon1.ShowBalloonTip(10000, "Sincronização E-Commerce", ex.Message.Trim, ToolTipIcon.Error)
                LogHelper.Salvar("Erro", "Integrado parcialmente." & ex.Message.Trim, ex)
                CarregaLogs()
            End If
        End Try
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub btnSincronizar_Click(sender As Object, e As EventArgs) Handles btnSincronizar.Click
        tmrExecucao.Enabled = False
        MandaIntegrar()
        tmrExecucao.Enabled = True
    End Sub
    Private Sub btnLimparLogs_Click(sender As Object, e As EventArgs) Handles btnLimparLogs.Click
        LogHelper.RemoverLogs()
        CarregaLogs()
    End Sub
    Private Sub CarregaLogs(Optional apenasErros As Boolean = False)
        If apenasErros Then
            txtLog.Text = LogHelper.RetornaLogs("Erro")
        Else
            txtLog.Text = LogHelper.RetornaLogs("")
        End If
        ' The counter always counts "Erro" entries across all logs, whichever filter fills the
        ' text box.
        lblErros.Text = String.Format("({0})", LogHelper.CarregaLogs.Where(Function(x) x.Acao.Equals("Erro")).Count)
    End Sub
    Private Sub picErros_Click(sender As Object, e As EventArgs) Handles picErros.Click
        CarregaLogsErros()
    End Sub
    Private Sub picTodos_Click(sender As Object, e As EventArgs) Handles picTodos.Click
        CarregaLogsTodos()
    End Sub
    Private Sub CarregaLogsErros()
        CarregaLogs(True)
        ' Bolding the active label shows which filter the log box is currently displaying.
        lblErros.Font = New Drawing.Font(lblErros.Font, FontStyle.Bold)
        lblTodos.Font = New Drawing.Font(lblTodos.Font, FontStyle.Regular)
    End Sub
    Private Sub CarregaLogsTodos()
        CarregaLogs()
        lblErros.Font = New Drawing.Font(lblErros.Font, FontStyle.Regular)
        lblTodos.Font = New Drawing.Font(lblTodos.Font, FontStyle.Bold)
    End Sub
#End Region

End Class

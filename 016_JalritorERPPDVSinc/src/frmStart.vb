' Startup window of the synchronizer. It refuses to run beside another copy of itself and shows a
' short "initializing" message. It then makes sure connection or API settings exist, taking them
' from the application's appSettings or asking for them in frmConfiguracoes. Last, it opens the
' form for the configured sync type and hides itself. frmStart_Load does these checks in order and
' calls AbreTela only once settings are in place. AbreTela then loads a fresh Configuracoes
' through Serializacao instead of reusing the MOD_Modulo object.
Option Compare Text

Imports System.Threading
Imports System.Configuration
Imports System.Collections.Specialized
Imports Jalritor.ERP.PDVSinc.Entidades

Public Class frmStart

    ' Mono runs Load again when the window is recreated during Load (ShowInTaskbar in AbreTela);
    ' the start runs once.
    Private iniciado As Boolean

    Private Sub frmStart_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Load can fire again when the window is recreated, so this flag keeps the checks and the
        ' form opening from running twice.
        If iniciado Then Return
        iniciado = True
        'Se Já estiver aberto um processo, fecha
        Dim x As Process() = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
        If x.Length > 1 Then
            MsgBox("Já existe uma instância do Sinc aberta!", vbInformation, "Atenção")
            Me.Close()
            Return
        End If

        ' The window is shown before the slow work below so that the status text is visible while
        ' it runs.
        ShowInTaskbar = True
        WindowState = FormWindowState.Normal
        StartPosition = FormStartPosition.CenterScreen
        Show()

        msn.Text = "Inicializando sincronizador..."

        ' Load runs on the UI thread, so DoEvents lets the new text paint before Sleep blocks the
        ' thread for two seconds.
        Application.DoEvents()

        Thread.Sleep(2000)

        Dim obj As New MOD_Modulo

        'Se Não existir, pergunta as configurações da API pro cara
        If obj.Configuracao.TipoSincronizador <> Enumerados.TipoSincronizador.SigiAuryn AndAlso
            obj.Configuracao.TipoSincronizador <> Enumerados.TipoSincronizador.ECommerces AndAlso
            obj.Configuracao.TipoSincronizador <> Enumerados.TipoSincronizador.Accera AndAlso
            obj.Configuracao.TipoSincronizador <> Enumerados.TipoSincronizador.Uniagro AndAlso
            (obj.Configuracao.BancoSQL = String.Empty And
            obj.Configuracao.ServidorSQL = String.Empty And
            obj.Configuracao.SenhaSQL = String.Empty And
            obj.Configuracao.UserSQL = String.Empty And
            obj.Configuracao.UrlWebServiceSQL = String.Empty And
            obj.Configuracao.UrlWebServiceEvraLixPDVSQL = String.Empty) Then
            ' This branch is for types other than SigiAuryn, ECommerces, Accera and Uniagro when
            ' all six SQL and web-service fields are empty. The comparisons use Option Compare
            ' Text and the non-short-circuit And, so every field is checked.
            Dim objConf As New AppSettingsReader
            Dim settings As NameValueCollection = ConfigurationManager.AppSettings

            ' Only empty fields take a value from a key. This branch runs only when all six are
            ' empty, so in practice all six come from banco, servidor, user, senha, urlWebService
            ' and urlWebServiceAlvoLin.
            If settings.Count > 0 Then ' arquivo de configuração encontrado
                'Banco SQL
                obj.Configuracao.BancoSQL = IIf(obj.Configuracao.BancoSQL = String.Empty, objConf.GetValue("banco", GetType(String)), obj.Configuracao.BancoSQL)

                'Servidor SQL
                obj.Configuracao.ServidorSQL = IIf(obj.Configuracao.ServidorSQL = String.Empty, objConf.GetValue("servidor", GetType(String)), obj.Configuracao.ServidorSQL)

                'Usuário SQL
                obj.Configuracao.UserSQL = IIf(obj.Configuracao.UserSQL = String.Empty, objConf.GetValue("user", GetType(String)), obj.Configuracao.UserSQL)

                'Senha SQL
                obj.Configuracao.SenhaSQL = IIf(obj.Configuracao.SenhaSQL = String.Empty, objConf.GetValue("senha", GetType(String)), obj.Configuracao.SenhaSQL)

                'Url Web services
                obj.Configuracao.UrlWebServiceSQL = IIf(obj.Configuracao.UrlWebServiceSQL = String.Empty, objConf.GetValue("urlWebService", GetType(String)), obj.Configuracao.UrlWebServiceSQL)

                'Url Web services AlvoLin
                obj.Configuracao.UrlWebServiceEvraLixPDVSQL = IIf(obj.Configuracao.UrlWebServiceEvraLixPDVSQL = String.Empty, objConf.GetValue("urlWebServiceAlvoLin", GetType(String)), obj.Configuracao.UrlWebServiceEvraLixPDVSQL)

                ' The filled settings are saved, so on the next start the fields are no longer
                ' empty and this branch is skipped.
                obj.SalvaConfiguracao(obj.Configuracao)
            Else
                ' With no appSettings at all, the user must confirm the settings dialog; any
                ' result other than OK ends the application.
                Dim frm As New frmConfiguracoes
                If Not frm.ShowDialog() = DialogResult.OK Then
                    Application.Exit()
                    Return
                End If
            End If
        ElseIf (obj.Configuracao.TipoSincronizador = Enumerados.TipoSincronizador.SigiAuryn Or
            obj.Configuracao.TipoSincronizador = Enumerados.TipoSincronizador.ECommerces Or
            obj.Configuracao.TipoSincronizador = Enumerados.TipoSincronizador.Uniagro) AndAlso
            (String.IsNullOrEmpty(obj.Configuracao.TokenApi) Or String.IsNullOrEmpty(obj.Configuracao.UrlSistema)) Then
            ' SigiAuryn, ECommerces and Uniagro work through an API and need both a token and a
            ' system URL. Accera matches neither branch and goes straight to AbreTela.
            Dim frmConfig As New Jalritor.ERP.PDVSinc.frmConfiguracoes
            If frmConfig.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Else
                Application.Exit()
                Return
            End If
        End If

        ' Reached only when settings already existed, were filled from appSettings, or the dialog
        ' returned OK.
        AbreTela()
    End Sub

    Private Sub AbreTela()
        Dim configs As New Entidades.Configuracoes
        Jalritor.ERP.PDVSinc.Entidades.Serializacao(Of Configuracoes).Deserialize(configs, Enumerados.pathArquivo.Configuracao) 'Chama as funções genéricas de serialize/deserialize      
        'Inicializa a tela principal
        ' ShowInTaskbar recreates the window, so it changes before the window is minimized: a
        ' minimized window recreated without a window manager waits for a map that never comes.
        ShowInTaskbar = False
        WindowState = FormWindowState.Minimized
        ' Each sync type opens its own form. A type without a case opens nothing, yet the start
        ' window is still hidden below.
        Select Case configs.TipoSincronizador
            ' Vendas_PDV and Pedidos_Qion share the same main form.
            Case Entidades.Enumerados.TipoSincronizador.Vendas_PDV, Entidades.Enumerados.TipoSincronizador.Pedidos_Qion
                Dim frmPrincipal As New frmPrincipal
                frmPrincipal.Show()
            Case Entidades.Enumerados.TipoSincronizador.Integracao_Neogrid
                Dim frm As New frmNeogrid
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Accera
                Dim frm As New frmRalsarexAccera
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Loreal_Accera
                Dim frm As New frmLorealAccera
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Syngenta
                Dim frm As New frmSyngenta
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Red_Bull
                Dim frm As New frmRedBul
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.DOW
                Dim frm As New frmDow
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Integracao_Campari
                Dim frm As New frmCampari
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.DJPDV
                Dim frm As New frmDJPDV
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Importacao_PreVendas
                Dim frm As New frmImportacaoPreVenda
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Importacao_ItensPreVenda
                Dim frm As New frmImportacaoItensPreVenda
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.SigiAuryn
                Dim frm As New frmSigiAuryn()
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.ECommerces
                ' Per-store entries are built from the comma-separated codes only while the list
                ' is empty. The entries are saved afterwards, so this runs once.
                If Not String.IsNullOrEmpty(configs.CodECommerces) AndAlso configs.ConfiguracoesECommerce.Count = 0 Then
                    Dim codECommerces As String()
                    codECommerces = configs.CodECommerces.Split(",")

                    ' For example, "3,7" gives two entries, with Cod 3 and Cod 7. An empty or
                    ' non-numeric piece, such as in "3,,7", makes Convert.ToInt32 throw and stops
                    ' the form opening.
                    For Each c As String In (From x In codECommerces Select Convert.ToInt32(x)).ToList
                        ' Each new store starts with order and product integration on, a 15-day
                        ' order window and an empty order-status filter.
                        configs.ConfiguracoesECommerce.Add(New ConfiguracaoECommerce With {.Cod = c, .IntegrarPedidos = True, .DiasSincronizacaoPedidos = 15, .IntegrarProdutos = True, .StatusPedidoIntegrar = String.Empty})
                    Next
                    Dim objModulo As New MOD_Modulo
                    objModulo.SalvaConfiguracao(configs)
                End If

                Dim frm As New frmECommerces
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.TELTENIX
                Dim frm As New frmTELTENIX
                frm.Show()
            Case Entidades.Enumerados.TipoSincronizador.Uniagro
                Dim frm As New frmUniagro
                frm.Show()
        End Select
        ' This runs after every case, including an unmatched type, so the start window is hidden
        ' on each path that reaches AbreTela.
        Me.Hide()
    End Sub

End Class

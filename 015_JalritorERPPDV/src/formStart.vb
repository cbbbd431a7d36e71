' Startup splash for the sales terminal: it asks a web service for a newer version and, when one
' exists, self-updates in two runs, copying its files into Old_Version, restarting from that copy,
' and letting the copy update the main folder and relaunch it. With no update, or a failed check,
' it goes on to AbreTerminal. For a client terminal set to update its database, AbreTerminal
' creates or upgrades the SQL Server database and does periodic maintenance. It then clears report
' temp files and opens the login form. A result text containing "Erro" stops the sequence, leaving
' the message on the splash.
Imports System.IO
Imports AtualizacaoDataBase
Imports Jalritor.ERP.PDV.Entidades
Public Class formStart

    Dim modiPDV As New MOD_PDV
    Dim modiAtu As New MOD_Atualizacao
    ''' <summary>
    ''' Holds the text returned by the update and database routines, shared by Load and
    ''' AbreTerminal; each step is judged failed by searching it for "Erro".
    ''' </summary>
    Dim mensagem As String = ""

    Private Sub frmStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = modiPDV.Cor1
        Me.ShowInTaskbar = True
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Width = 623
        Me.Height = 307
        ' Shown and pumped with DoEvents before the blocking work below, because Load runs on the
        ' UI thread and the splash would otherwise not paint until Load ends.
        Me.Show()
        lblHeader.Text = "Iniciando Terminal de Vendas! Aguarde..."
        msn.Text = "Inicializando..."
        Application.DoEvents()

        System.Threading.Thread.Sleep(2000)
        Try
            ' An update is looked for only when the web service answers; otherwise control falls
            ' through to AbreTerminal.
            If modiPDV.WS.VerificaConexao Then
                msn.Text = "Verificando Atualizações..."
                Application.DoEvents()
                Dim versao As String = modiPDV.WS.VerificaAtualizacoes(modiPDV.Configuracao.Versao, "HTTP", modiPDV.Configuracao.URLWebService, modiPDV.Configuracao.CodEmpresas)
                ' An empty result means the installed version is current.
                If versao <> "" Then
                    lblHeader.Text = "Atualizando Terminal de Vendas! Aguarde..."
                    ' The upper-cased path test tells which half of the update is running: a copy
                    ' started from Old_Version applies the update to the parent folder, while the
                    ' main executable first makes that copy.
                    If InStr(UCase(My.Application.Info.DirectoryPath), "OLD_VERSION") > 0 Then
                        mensagem = modiAtu.AtualizaSistema(versao, msn, "", ProgressBar1)
                        ' Both this branch and the Else branch relaunch the main executable from
                        ' the parent folder; only an "Erro" result stops here.
                        If InStr(mensagem, "AbreTerminal") Then
                            Application.Exit()
                            Shell(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") + "\Jalritor.ERP.PDV.exe", vbMaximizedFocus)
                            Exit Sub
                        ElseIf InStr(mensagem, "Erro") Then
                            ' Load returns without calling AbreTerminal, so the splash keeps the
                            ' message and the login never opens.
                            msn.Text = mensagem + " CONTATE O SUPORTE TÉCNICO."
                            Application.DoEvents()
                            Exit Sub
                        Else
                            System.Threading.Thread.Sleep(2000)
                            Application.Exit()
                            Shell(My.Application.Info.DirectoryPath.Replace("\Old_Version", "") + "\Jalritor.ERP.PDV.exe", vbMaximizedFocus)
                            Exit Sub
                        End If
                    Else
                        msn.Text = " Excluindo Pasta Old_Version."
                        Application.DoEvents()
                        ' Deleting and recreating the folder means it holds only the files copied
                        ' in this run.
                        If System.IO.Directory.Exists(My.Application.Info.DirectoryPath + "\Old_Version\") Then
                            System.IO.Directory.Delete(My.Application.Info.DirectoryPath + "\Old_Version\", True)
                        End If
                        System.Threading.Thread.Sleep(2000)
                        msn.Text = " Criando Pasta Old_Version."
                        Application.DoEvents()
                        System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath + "\Old_Version\")
                        msn.Text = " Copiando arquivos Old_Version."
                        Application.DoEvents()

                        Dim dir As New IO.DirectoryInfo(My.Application.Info.DirectoryPath)
                        Dim file As IO.FileInfo
                        ' GetFiles lists only top-level files, so subfolders are not copied; True
                        ' lets a copy overwrite.
                        For Each file In dir.GetFiles
                            System.IO.File.Copy(My.Application.Info.DirectoryPath + "\" + file.Name, My.Application.Info.DirectoryPath + "\Old_Version\" + file.Name, True)
                        Next

                        System.Threading.Thread.Sleep(2000)
                        ' The main program quits and starts the copy, so its own files are no
                        ' longer in use while the copy replaces them.
                        Application.Exit()
                        Shell(My.Application.Info.DirectoryPath + "\Old_Version\Jalritor.ERP.PDV.exe", vbNormalFocus)
                        Exit Sub
                    End If

                End If

            End If
        Catch ex As Exception

        End Try
        ' Also reached when there is no connection or when the update check throws, so the
        ' terminal still opens. It runs once Load has finished: AbreTerminal takes this form off the
        ' taskbar, which recreates its window, and under Mono that waits forever inside Load.
        Me.BeginInvoke(New MethodInvoker(AddressOf AbreTerminal))
    End Sub

    Private Sub AbreTerminal()
        If modiPDV.Configuracao.AtualizarBanco Then
            ' Only a client-type terminal with AtualizarBanco set does database work; any other
            ' configuration goes straight to cleanup and login.
            If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Cliente Then

                Dim modDB As New MOD_DB
                Dim modPDV As New MOD_PDV
                Dim bdatu As New RealizaAtualizacao
                Dim AuxCriBase As Boolean = False
                ' Connects to master first, because the terminal's own database may not exist yet.
                modDB.StrSql = String.Format("Persist Security Info=False;User ID={0};Password={1};Initial Catalog={2};Data Source={3};Connection TimeOut=200", modPDV.Configuracao.UsuarioSQL, modPDV.Configuracao.SenhaSQL, "master", modPDV.Configuracao.ServidorSQL)

                ' Single quotes in the name are doubled to keep it inside the SQL string literal;
                ' a blank result means no database of that name was found.
                If modPDV.RetornaBranco(modDB.PegaCampo("", "Name", 0, "", "SELECT name FROM sys.databases Where name = '" & Replace(modPDV.Configuracao.BaseDados, "'", "''") & "'", "Cod")) = "" Then
                    Dim resu As DialogResult = MessageBox.Show("Banco de dados não foi encontrado. Deseja criá-lo?", "Atenção!", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If resu = DialogResult.Yes Then
                        mensagem = bdatu.CriarDataBasePDV(modDB.StrSql, modPDV.Configuracao.BaseDados)

                        If InStr(mensagem, "Erro") Then
                            MessageBox.Show(mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            msn.Text = mensagem + " CONTATE O SUPORTE TÉCNICO."
                            Application.DoEvents()
                            Exit Sub
                        End If

                        ' A terminal that never synchronised has no such file.
                        Dim arquivoDatas As String = Entidades.Serializacao(Of DatasAtualizacao).CarregaPathArquivo(Entidades.Enumerados.pathArquivo.DatasAtualizacao)
                        If IO.File.Exists(arquivoDatas) Then Kill(arquivoDatas)
                        ' Marks the database as newly created, which skips the upgrade and
                        ' maintenance below.
                        AuxCriBase = True
                    End If
                End If
                If Not AuxCriBase Then
                    ' Also reached when the database existed or the user declined creation;
                    ' switches the connection to the terminal's own database.
                    modDB.StrSql = String.Format("Persist Security Info=False;User ID={0};Password={1};Initial Catalog={2};Data Source={3};Connection TimeOut=200", modPDV.Configuracao.UsuarioSQL, modPDV.Configuracao.SenhaSQL, modPDV.Configuracao.BaseDados, modPDV.Configuracao.ServidorSQL)
                    mensagem = bdatu.AtualizarPDV(modDB.StrSql)
                    If InStr(mensagem, "Erro") Then
                        msn.Text = mensagem + " CONTATE O SUPORTE TÉCNICO."
                        Application.DoEvents()
                        Exit Sub
                    End If
                    ' Maintenance is due three days after DataIndice: a value stored as midnight
                    ' of day 10 gives midnight of day 13, and from then on Compare returns zero or
                    ' less.
                    If DateTime.Compare(CDate(modDB.PegaCampo("", "DataIndice", 0, "", "Select TOP 1 isnull(DataIndice,'') as DataIndice From TAB_ConfiguradorGeral", "Cod")).AddDays(3), Now) <= 0 Then
                        msn.Text = "Realizando Manutenção no Banco de Dados... Aguarde!!!"
                        Application.DoEvents()

                        mensagem = modiAtu.VerificaIndicesFragmentados()
                        If InStr(mensagem, "Erro") Then
                            msn.Text = mensagem + " CONTATE O SUPORTE TÉCNICO."
                            Application.DoEvents()
                            Exit Sub
                        End If

                        mensagem = modiAtu.RedimencionarArquivoLog()
                        If InStr(mensagem, "Erro") Then
                            msn.Text = mensagem + " CONTATE O SUPORTE TÉCNICO."
                            Application.DoEvents()
                            Exit Sub
                        End If

                        ' Stores today's date with no time (style 103 reads day/month/year), so
                        ' the next run falls due at midnight three days later.
                        modDB.ExecutaSQLDBLocal("Update TAB_ConfiguradorGeral set DataIndice = convert(datetime,'" & Format(Now, "dd/MM/yyyy") & "',103)")

                        msn.Text = "Manutenção Realizada com Sucesso!"
                        Application.DoEvents()
                    End If

                End If
            End If
        End If

        Dim sTemp As String = My.Application.Info.DirectoryPath + "\Relatorio\Temp"
        Try
            ' Errors while deleting leftover report files are ignored so they cannot block the
            ' login.
            If (System.IO.Directory.Exists(sTemp)) Then
                System.IO.Directory.Delete(sTemp, True)
            End If
        Catch ex As Exception

        End Try
        modiPDV.TestaConexaoServidor()
        Dim frm As frmLogin
        ' frm is a fresh local and is always Nothing here, so this block always runs.
        If IsNothing(frm) Then
            Me.WindowState = FormWindowState.Minimized
            Me.ShowInTaskbar = False
            frm = New frmLogin
            ' ShowDialog blocks until the login form closes; only then is the splash closed.
            frm.ShowDialog()
            Me.Close()
        End If
    End Sub
End Class

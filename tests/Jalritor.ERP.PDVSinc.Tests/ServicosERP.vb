' Starts the stand-in for the ERP's SOAP services (stubs/ERPWebServices/start.sh) on free 127.0.0.1 ports, working
' on the database ERP of the SQL Server stand-in at the given port, and stops it at Dispose.
Imports System.Diagnostics

Public NotInheritable Class ServicosERP
    Implements IDisposable

    Private ReadOnly Processo As Process
    Public ReadOnly Property Url As String

    Public ReadOnly Property UrlAlvoLin As String
        Get
            Return Url & "WS_AlvoLin.asmx"
        End Get
    End Property

    Public ReadOnly Property UrlPDV As String
        Get
            Return Url & "WS_PDV.asmx"
        End Get
    End Property

    Public Sub New(portaSql As Integer)
        Dim porta As Integer = PortaLivre()
        Dim info As New ProcessStartInfo("bash", """" & LocalizaScript() & """ " & porta & " " & PortaLivre()) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("ERP_DATA_SOURCE") = "127.0.0.1," & portaSql
        Processo = Process.Start(info)
        Processo.BeginOutputReadLine()
        Processo.BeginErrorReadLine()
        Url = "http://127.0.0.1:" & porta & "/"
        ' Mono's ASP.NET compiles the services at the first request.
        Dim limite As DateTime = DateTime.Now.AddSeconds(120)
        Do
            Try
                Using cliente As New Net.WebClient
                    cliente.DownloadString(UrlAlvoLin & "?wsdl")
                End Using
                Exit Do
            Catch ex As Net.WebException When DateTime.Now < limite
                Threading.Thread.Sleep(500)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Makes the database ERP on the SQL Server stand-in at the given port as the web host's start does: 001's
    ''' RealizaAtualizacao.Atualizar on a connection file naming it.
    ''' </summary>
    Public Shared Sub CriaBancoERP(portaSql As Integer)
        Dim pasta As String = Path.Combine(Path.GetTempPath(), "conn-" & Guid.NewGuid().ToString("N"))
        Dim conn As New Jalritor.Util.Conn.Connection With {.DiretorioConn = pasta, .Server = "127.0.0.1," & portaSql, .User = "sa", .Password = "x"}
        conn.DataBase.Add(New Jalritor.Util.Conn.DataBase With {.DataBaseName = "ERP"})
        conn.Write()
        Dim retorno As String = New AtualizacaoDataBase.RealizaAtualizacao With {.DiretorioConn = pasta}.Atualizar()
        If retorno <> String.Empty Then Throw New InvalidOperationException(retorno)
    End Sub

    Public Shared Function PortaLivre() As Integer
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        PortaLivre = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>
    ''' stubs/ERPWebServices/start.sh above the test's folder.
    ''' </summary>
    Private Shared Function LocalizaScript() As String
        Dim pasta As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While pasta IsNot Nothing
            Dim script As String = Path.Combine(pasta.FullName, "stubs", "ERPWebServices", "start.sh")
            If File.Exists(script) Then Return script
            pasta = pasta.Parent
        End While
        Throw New FileNotFoundException("stubs/ERPWebServices/start.sh not found")
    End Function

    ''' <summary>
    ''' SIGTERM, on which the script stops the FastCGI server and nginx it started.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Processo.HasExited Then Return
        Process.Start("kill", "-TERM " & Processo.Id).WaitForExit()
        Processo.WaitForExit(15000)
    End Sub

End Class

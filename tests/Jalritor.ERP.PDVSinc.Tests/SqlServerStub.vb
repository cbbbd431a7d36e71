' Starts the SQL Server stand-in (stubs/SqlServer) on a free 127.0.0.1 port with a temporary data
' folder and an empty database ERP (unless told not to), and writes the Configuracao.xml that points PDVSinc's
' MOD_DB at it.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Jalritor.ERP.PDVSinc.Entidades

Public NotInheritable Class SqlServerStub
    Implements IDisposable

    Private ReadOnly Processo As Process
    Private ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "pdvsinc-sql-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Property Porta As Integer

    Public Sub New(Optional criaBanco As Boolean = True)
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Porta = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Directory.CreateDirectory(DataDir)

        Processo = Process.Start(New ProcessStartInfo("dotnet", """" & LocalizaDll() & """ --port " & Porta & " --data """ & DataDir & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim pronto As New ManualResetEventSlim()
        AddHandler Processo.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing AndAlso e.Data.Contains("listening") Then pronto.Set()
        Processo.BeginOutputReadLine()
        Processo.BeginErrorReadLine()
        If Not pronto.Wait(TimeSpan.FromSeconds(60)) Then
            Dispose()
            Throw New InvalidOperationException("the SQL Server stand-in did not start")
        End If
        If Not criaBanco Then Return
        Using cn As New System.Data.SqlClient.SqlConnection("User ID=sa;Password=x;Initial Catalog=master;Data Source=127.0.0.1," & Porta)
            cn.Open()
            Call New System.Data.SqlClient.SqlCommand("Create Database ERP", cn).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' SQLSERVER_STUB_DLL, else the build of stubs/SqlServer above the test's folder.
    ''' </summary>
    Private Shared Function LocalizaDll() As String
        Dim variavel As String = Environment.GetEnvironmentVariable("SQLSERVER_STUB_DLL")
        If Not String.IsNullOrEmpty(variavel) AndAlso File.Exists(variavel) Then Return variavel
        Dim pasta As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While pasta IsNot Nothing
            Dim bin As String = Path.Combine(pasta.FullName, "stubs", "SqlServer", "bin")
            If Directory.Exists(bin) Then
                Dim achado = Directory.GetFiles(bin, "SqlServer.dll", SearchOption.AllDirectories).OrderByDescending(Function(f) File.GetLastWriteTimeUtc(f)).FirstOrDefault()
                If achado IsNot Nothing Then Return achado
            End If
            pasta = pasta.Parent
        End While
        Throw New FileNotFoundException("SqlServer.dll of stubs/SqlServer not found; build it or set SQLSERVER_STUB_DLL")
    End Function

    ''' <summary>
    ''' Configuracao.xml beside the program, with the SQL settings of the stand-in.
    ''' </summary>
    Public Function Configura(config As Configuracoes) As Configuracoes
        config.ServidorSQL = "127.0.0.1," & Porta
        config.BancoSQL = "ERP"
        config.UserSQL = "sa"
        config.SenhaSQL = "x"
        Serializacao(Of Configuracoes).Serialize(config, Enumerados.pathArquivo.Configuracao)
        Return config
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections to this server would be handed to a later one on the same port.
        SqlClient.SqlConnection.ClearAllPools()
        Try
            If Not Processo.HasExited Then
                Processo.Kill()
                Processo.WaitForExit(5000)
            End If
        Catch ex As InvalidOperationException
        End Try
        Try
            Directory.Delete(DataDir, True)
        Catch ex As IOException
        End Try
    End Sub

End Class

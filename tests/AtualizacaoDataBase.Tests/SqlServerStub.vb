' Starts the SQL Server stand-in (stubs/SqlServer) on a free 127.0.0.1 port with a temporary data
' folder, for tests that reach it through System.Data.SqlClient.
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public NotInheritable Class SqlServerStub
    Implements IDisposable

    ''' <summary>
    ''' The stub server process. It is started by the constructor and killed in Dispose.
    ''' </summary>
    Private ReadOnly Processo As Process

    Public ReadOnly Property Porta As Integer

    Public ReadOnly Property DataDir As String

    Public Sub New()
        ' The DLL is located first, so a missing build fails before a port or folder is taken.
        Dim Dll As String = LocalizaDll()

        ' Port 0 lets the OS choose a free loopback port. The listener is stopped so the child
        ' process can bind that port.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Porta = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()

        ' Each fixture gets its own data folder, which Dispose deletes.
        DataDir = Path.Combine(Path.GetTempPath(), "sqlstub-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(DataDir)

        ' The paths are quoted so folders with spaces reach the stub as single arguments.
        Dim Info As New ProcessStartInfo("dotnet", """" & Dll & """ --port " & Porta & " --data """ & DataDir & """") With {
            .UseShellExecute = False,
            .RedirectStandardOutput = True,
            .RedirectStandardError = True}

        Processo = Process.Start(Info)

        Dim Pronto As New ManualResetEventSlim()
        ' The constructor counts the server as ready at the first stdout line containing
        ' "listening".
        AddHandler Processo.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing AndAlso e.Data.Contains("listening") Then Pronto.Set()
        ' Redirected stderr is drained by an empty handler so the child never blocks on a full
        ' pipe.
        AddHandler Processo.ErrorDataReceived, Sub(s, e)
                                               End Sub
        Processo.BeginOutputReadLine()
        Processo.BeginErrorReadLine()

        ' After 60 seconds without the ready line, Dispose kills the process and removes the
        ' folder before the exception is thrown.
        If Not Pronto.Wait(TimeSpan.FromSeconds(60)) Then
            Dispose()
            Throw New InvalidOperationException("the SQL Server stand-in did not start: " & Dll)
        End If
    End Sub

    ''' <summary>
    ''' SQLSERVER_STUB_DLL, else the build of stubs/SqlServer found above the test's folder.
    ''' </summary>
    Public Shared Function LocalizaDll() As String
        Dim Variavel As String = Environment.GetEnvironmentVariable("SQLSERVER_STUB_DLL")
        ' The variable is used only when it points at an existing file. Otherwise the search below
        ' runs.
        If Not String.IsNullOrEmpty(Variavel) AndAlso File.Exists(Variavel) Then Return Variavel

        ' Walks up from the test's base folder, one parent at a time, until the root.
        Dim Pasta As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Pasta IsNot Nothing
            Dim Bin As String = Path.Combine(Pasta.FullName, "stubs", "SqlServer", "bin")
            If Directory.Exists(Bin) Then
                ' All build configurations under bin are searched, and the most recently written
                ' SqlServer.dll wins.
                Dim Achado = Directory.GetFiles(Bin, "SqlServer.dll", SearchOption.AllDirectories).
                    OrderByDescending(Function(f) File.GetLastWriteTimeUtc(f)).FirstOrDefault()
                If Achado IsNot Nothing Then Return Achado
            End If
            Pasta = Pasta.Parent
        End While

        Throw New FileNotFoundException("SqlServer.dll of stubs/SqlServer not found; build it or set SQLSERVER_STUB_DLL")
    End Function

    ''' <summary>
    ''' The connection string as the PDV builds it (formStart), pointed at the stand-in.
    ''' </summary>
    Public Function StrSQL(BaseDados As String) As String
        ' Connection TimeOut is in seconds, so connections wait up to 200 seconds.
        Return "Persist Security Info=False;User ID=sa;Password=x;Initial Catalog=" & BaseDados & ";Data Source=127.0.0.1," & Porta & ";Connection TimeOut=200"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections to this server would be handed to a later one on the same port.
        SqlClient.SqlConnection.ClearAllPools()
        Try
            ' Dispose can run from the failed constructor as well as from xUnit. HasExited and
            ' Kill may throw InvalidOperationException, which is ignored.
            If Not Processo.HasExited Then
                Processo.Kill()
                Processo.WaitForExit(5000)
            End If
        Catch ex As InvalidOperationException
        End Try
        Try
            ' Files still locked by the exiting process can make the delete fail. Those errors are
            ' ignored and the folder is left behind.
            Directory.Delete(DataDir, True)
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

End Class

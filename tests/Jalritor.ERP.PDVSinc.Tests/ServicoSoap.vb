' Answers the calls a test's job makes to the ERP on a free 127.0.0.1 port: the SOAP services
' (WS_PDV, WS_AlvoLin), where each call gets resposta(operation, request body) as its result, or,
' with soap False, the REST API, where each call gets resposta(path, request body) as its JSON
' body. The request bodies are kept in order.
Public NotInheritable Class ServicoSoap
    Implements IDisposable

    Private ReadOnly Servico As New Net.HttpListener
    Public ReadOnly Pedidos As New List(Of String)
    Public ReadOnly Property Url As String

    Public Sub New(resposta As Func(Of String, String, String), Optional soap As Boolean = True)
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim porta As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Url = "http://127.0.0.1:" & porta & "/ws.asmx"
        Servico.Prefixes.Add("http://127.0.0.1:" & porta & "/")
        Servico.Start()
        Threading.Tasks.Task.Run(
            Sub()
                While Servico.IsListening
                    Dim contexto As Net.HttpListenerContext
                    Try
                        contexto = Servico.GetContext()
                    Catch ex As Exception
                        Exit While
                    End Try
                    Dim corpo As String = New StreamReader(contexto.Request.InputStream).ReadToEnd()
                    SyncLock Pedidos
                        Pedidos.Add(corpo)
                    End SyncLock
                    Dim envelope As Byte()
                    If soap Then
                        Dim operacao As String = contexto.Request.Headers("SOAPAction").Trim(""""c).Replace("http://tempuri.org/", "")
                        envelope = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
                            "<" & operacao & "Response xmlns=""http://tempuri.org/""><" & operacao & "Result>" & resposta(operacao, corpo) & "</" & operacao & "Result></" & operacao & "Response></soap:Body></soap:Envelope>")
                        contexto.Response.ContentType = "text/xml; charset=utf-8"
                    Else
                        envelope = Text.Encoding.UTF8.GetBytes(resposta(contexto.Request.Url.AbsolutePath, corpo))
                        contexto.Response.ContentType = "application/json"
                    End If
                    contexto.Response.ContentLength64 = envelope.Length
                    contexto.Response.KeepAlive = False
                    contexto.Response.OutputStream.Write(envelope, 0, envelope.Length)
                    contexto.Response.Close()
                End While
            End Sub)
    End Sub

    ''' <summary>
    ''' A DataTable as a web method returns it (schema and diffgram).
    ''' </summary>
    Public Shared Function Tabela(dados As DataTable) As String
        Dim xml As New StringWriter
        Call New Xml.Serialization.XmlSerializer(GetType(DataTable)).Serialize(xml, dados)
        Return String.Concat(XElement.Parse(xml.ToString()).Nodes()).Replace("<DocumentElement>", "<DocumentElement xmlns="""">")
    End Function

    ''' <summary>
    ''' The arguments of the last call of the operation, by name.
    ''' </summary>
    Public Function Argumentos(operacao As String) As XElement
        Return Pedidos.Select(Function(p) XElement.Parse(p).Descendants(XName.Get(operacao, "http://tempuri.org/")).SingleOrDefault()).Last(Function(x) x IsNot Nothing)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Servico.Close()
    End Sub

End Class

Imports Jalritor.ERP.PDVSinc.Entidades

''' <summary>
''' The sync log kept in Log.xml beside the program (Serializacao, pathArquivo.Log): one entry per
''' Salvar, read back as a list or as text for the log box.
''' </summary>
Public Class LogHelper

    Public Function CarregaLogs() As List(Of Log)
        Dim logs As New List(Of Log)
        Serializacao(Of Log).Deserialize(logs, Enumerados.pathArquivo.Log)
        Return logs
    End Function

    Public Sub Salvar(acao As String, mensagem As String, Optional ex As Exception = Nothing)
        Dim logs As List(Of Log) = CarregaLogs()
        logs.Add(New Log With {.Data = Format(Now, "dd/MM/yyyy HH:mm:ss"),
                               .Acao = acao,
                               .Message = mensagem,
                               .InnerException = If(ex Is Nothing OrElse ex.InnerException Is Nothing, String.Empty, ex.InnerException.Message)})
        Serializacao(Of Log).Serialize(logs, Enumerados.pathArquivo.Log)
    End Sub

    ''' <summary>
    ''' The entries whose Acao equals acao (all of them when acao is empty), newest first, one per
    ''' line as "data - acao: mensagem".
    ''' </summary>
    Public Function RetornaLogs(acao As String) As String
        Dim texto As New System.Text.StringBuilder
        For Each item In CarregaLogs().Where(Function(x) acao = String.Empty OrElse x.Acao.Equals(acao)).Reverse()
            texto.AppendLine(item.Data & " - " & item.Acao & ": " & item.Message)
            If Not String.IsNullOrEmpty(item.InnerException) Then texto.AppendLine("    " & item.InnerException)
        Next
        Return texto.ToString()
    End Function

    Public Sub RemoverLogs()
        Serializacao(Of Log).Serialize(New List(Of Log), Enumerados.pathArquivo.Log)
    End Sub

End Class

' Turns the scripts returned by RetornaQuerySQL into a list of QuerySQL entries, numbering them in
' order from 1.
Imports AtualizacaoDataBase.Entidades

Namespace Scripts_ERP.Desativado
Friend Partial Class SQLSTabelasCRM

    Public Function CarregaQuerySQL() As List(Of QuerySQL)
        Dim _result As ArrayList = RetornaQuerySQL()
        Dim _query As New List(Of QuerySQL)
        For _c As Integer = 0 To _result.Count - 1
            ' Cod is the position plus one, so the third script gets 3. The list from
            ' RetornaQuerySQL is empty, so the result is an empty list.
            _query.Add(AdicionaQuerySQL(_c + 1, CStr(_result(_c))))
        Next
        Return _query
    End Function

    ''' <summary>
    ''' The legacy CRM scripts were retired with this namespace: the list holds no script.
    ''' </summary>
    Private Function RetornaQuerySQL() As ArrayList
        Return New ArrayList
    End Function

#Region "Métodos"
    Private Function AdicionaQuerySQL(_Cod As Integer, _Query As String) As QuerySQL
        Dim _result As New QuerySQL
        _result.Cod = _Cod
        _result.Query = _Query
        Return _result
    End Function
#End Region

End Class
End Namespace

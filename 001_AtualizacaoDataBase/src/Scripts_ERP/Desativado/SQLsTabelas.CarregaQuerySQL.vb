' Turns the ordered SQL texts returned by RetornaQuerySQL into QuerySQL entries, numbering each by
' its position in that list.
Namespace Scripts_ERP.Desativado
Partial Class SQLsTabelas

    Public Function CarregaQuerySQL() As List(Of Entidades.QuerySQL)

        Dim _ArrayListSQL As ArrayList = RetornaQuerySQL()
        Dim _ListaRetorno As New List(Of Entidades.QuerySQL)

        For i As Integer = 0 To _ArrayListSQL.Count - 1
            ' Codes are 1-based, so the third query gets Cod 3; inserting or reordering queries
            ' shifts the codes of every later query.
            _ListaRetorno.Add(AdicionaQuerySQL(i + 1, _ArrayListSQL(i)))
        Next

        Return _ListaRetorno

    End Function

    Private Function AdicionaQuerySQL(ByVal _Cod As Integer, ByVal _Query As String) As Entidades.QuerySQL

        Dim _RetornoItem As New Entidades.QuerySQL

        _RetornoItem.Cod = _Cod
        _RetornoItem.Query = _Query

        Return _RetornoItem

    End Function

End Class
End Namespace

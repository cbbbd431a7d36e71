Imports AtualizacaoDataBase.Entidades
Namespace Scripts_ERP
    Partial Friend Class SQLsTabelas

        Private QuerySQL As List(Of AtualizacaoDataBase.Entidades.QuerySQL)

        Sub New()

            MyBase.New

            ' Starts empty; List keeps the order in which scripts are added.
            QuerySQL = New List(Of QuerySQL)

        End Sub

    End Class
End Namespace

Imports System.Text.RegularExpressions

Namespace Scripts_ERP
    ''' <summary>
    ''' The ERP views, dropped and created again on every update so that each database has the
    ''' definitions a new database gets (SQLsNewDataBase).
    ''' </summary>
    Friend Class SQLsViews

        ''' <summary>
        ''' One drop script and one create script per view, numbered in run order. None of these
        ''' views reads lot costs, so UsarControleCustoLote selects no other definition.
        ''' </summary>
        Public Function RetornaQueryViews(UsarControleCustoLote As Boolean) As List(Of Entidades.QuerySQL)
            Dim Lista As New List(Of Entidades.QuerySQL)

            For Each View In New SQLsNewDataBase().CarregaSQLNewDataBaseView()
                Dim Nome As String = Regex.Match(View.Query, "VIEW\s+(?:\[?dbo\]?\.)?\[?(\w+)\]?", RegexOptions.IgnoreCase).Groups(1).Value

                Lista.Add(New Entidades.QuerySQL With {.Cod = Lista.Count + 1, .Query = " IF OBJECT_ID('dbo." & Nome & "', 'V') IS NOT NULL DROP VIEW [dbo].[" & Nome & "] "})
                Lista.Add(New Entidades.QuerySQL With {.Cod = Lista.Count + 1, .Query = View.Query})
            Next

            Return Lista
        End Function

    End Class
End Namespace

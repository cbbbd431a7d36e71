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
                Dim Nome As Match = Regex.Match(View.Query, "VIEW\s+(?:\[?(\w+)\]?\.)?\[?(\w+)\]?", RegexOptions.IgnoreCase)
                Dim Esquema As String = If(Nome.Groups(1).Success, Nome.Groups(1).Value, "dbo")

                Lista.Add(New Entidades.QuerySQL With {.Cod = Lista.Count + 1, .Query = " IF OBJECT_ID('" & Esquema & "." & Nome.Groups(2).Value & "', 'V') IS NOT NULL DROP VIEW [" & Esquema & "].[" & Nome.Groups(2).Value & "] "})
                Lista.Add(New Entidades.QuerySQL With {.Cod = Lista.Count + 1, .Query = View.Query})
            Next

            Return Lista
        End Function

    End Class
End Namespace

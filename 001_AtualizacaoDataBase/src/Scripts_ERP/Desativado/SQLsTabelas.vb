Namespace Scripts_ERP.Desativado
Partial Friend Class SQLsTabelas

    ''' <summary>
    ''' Other partial parts of this class cannot declare another parameterless constructor.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Create Tables"

    ''' <summary>
    ''' The legacy structure scripts were retired with this namespace: the list holds no script,
    ''' so Atualizar_Old runs none.
    ''' </summary>
    Private Function RetornaQuerySQL() As ArrayList
        Return New ArrayList
    End Function

#End Region
End Class
End Namespace

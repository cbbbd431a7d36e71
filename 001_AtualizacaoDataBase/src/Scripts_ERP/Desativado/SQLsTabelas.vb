Namespace Scripts_ERP.Desativado
Partial Friend Class SQLsTabelas

    ''' <summary>
    ''' Other partial parts of this class cannot declare another parameterless constructor.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Create Tables"
#End Region
End Class
End Namespace

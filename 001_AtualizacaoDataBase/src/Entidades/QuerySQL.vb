Namespace Entidades
    ''' <summary>
    ''' One update script: Cod is its number in the list (1-based), Query the T-SQL text that runs as
    ''' one batch.
    ''' </summary>
    Public Class QuerySQL

        Public Property Cod As Integer

        Public Property Query As String

    End Class
End Namespace

' Holds an Integer Cod with its Descricao text and nothing else.
Namespace Entidades
Public Class ItemVendaGrade

    Public Property Cod As Integer
    Public Property Descricao As String

End Class
End Namespace

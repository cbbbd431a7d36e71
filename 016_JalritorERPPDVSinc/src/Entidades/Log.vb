' Holds one log entry's date, action, message and inner exception text, all as strings.
Namespace Entidades
    Public Class Log
        Public Property Data As String
        Public Property Acao As String
        Public Property Message As String
        Public Property InnerException As String
    End Class
End Namespace

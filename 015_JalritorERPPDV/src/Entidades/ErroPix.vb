' Wraps a single ExceptionMessage string, which is its only member.
Namespace Entidades
Public Class ErroPix

    Public Property ExceptionMessage As String
End Class
End Namespace

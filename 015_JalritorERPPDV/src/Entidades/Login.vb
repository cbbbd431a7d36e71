' Plain holder with public fields for user name, password, user code and token.
Namespace Entidades
Public Class Login

#Region "Properties"

        Public usuario As String
        Public senha As String
        Public CodUsuario As Integer
        Public Token As String

#End Region

End Class
End Namespace

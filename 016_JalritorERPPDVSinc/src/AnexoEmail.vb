' Describes one email attachment read by Email.EnviarEmail: its content or file path, file name,
' media type and kind.
Imports System.Web

Public Class AnexoEmail
    Public Anexo As Object
    Public NomeAnexo As String
    Public MediaType As String = "application/pdf"
    Public TipoAnexo As TipoAnexo
End Class

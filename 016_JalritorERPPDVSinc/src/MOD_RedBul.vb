''' <summary>
''' Formata trims a value, passes it through modi.TirarAcento and optionally modi.SomenteNumeros,
''' cuts it to Tamanho characters and appends a tab. ImprimeLinha writes a finished line to the file
''' number in ff, which callers must set first.
''' </summary>
Public Class MOD_RedBul

    Dim modi As New MOD_Modulo
    Private _ff As Integer

    Public Property ff As Integer
        Get
            Return _ff
        End Get
        Set(value As Integer)
            _ff = value
        End Set
    End Property

    Public Function Formata(Valor As String, Optional Tamanho As Integer = 254, Optional SomenteNumeros As Boolean = False) As String

        Valor = Trim(Valor)
        Valor = modi.TirarAcento(Valor)

        If SomenteNumeros Then Valor = modi.SomenteNumeros(Valor)

        ' Mid truncates, so a 300-character value keeps only its first 254 characters, and shorter
        ' values pass whole.
        Valor = Mid(Valor, 1, Tamanho)

        Valor &= Chr(9)

        Formata = Valor

    End Function

    Public Sub ImprimeLinha(Linha As String)

        PrintLine(ff, Linha)

        Linha = ""

    End Sub

End Class

''' <summary>
''' Formats fields for semicolon-delimited export lines. The typed Formata overloads turn Decimal
''' and Integer values into text, shape the text by TipoCampo, and append the separator through the
''' two-argument Formata. ImprimeLinha writes each line to the file number in ff, which callers set
''' after opening the file.
''' </summary>
Public Class MOD_Uniagro
    Dim modi As New MOD_Modulo
    Public Property ff As Integer
    Public Function Formata(valor As String, Optional ByVal separador As String = ";") As String
        ' The separator is appended before Trim, so only leading spaces go: "  ab " becomes "ab
        ' ;".
        valor &= separador
        valor = Trim(valor)
        Return valor
    End Function

    Public Function Formata(valor As Decimal, tamanho As Integer, tipoCampo As TipoCampo, Optional ByVal formato As String = "", Optional ByVal separador As String = ";") As String
        Return Formata(valor.ToString, tamanho, tipoCampo, formato, separador)
    End Function

    Public Function Formata(valor As Integer, tamanho As Integer, tipoCampo As TipoCampo, Optional ByVal formato As String = "", Optional ByVal separador As String = ";") As String
        Return Formata(valor.ToString, tamanho, tipoCampo, formato, separador)
    End Function

    Public Function Formata(texto As String, tamanho As Integer, tipoCampo As TipoCampo, Optional ByVal formato As String = "", Optional ByVal separador As String = ";") As String
        Select Case tipoCampo
            Case TipoCampo.Texto
                texto = Mid(texto, 1, tamanho)
            Case TipoCampo.Numero
                texto = CStr(modi.RetornaZero(texto))
                If Not String.IsNullOrEmpty(formato) Then
                    texto = String.Format("{0:" & formato & "}", modi.RetornaZero(texto))
                End If
                texto = Mid(texto, 1, tamanho)
            Case TipoCampo.Valor
                ' Valor skips truncation, so tamanho is ignored. A culture-formatted decimal such
                ' as 12,5 becomes 12.5.
                texto = texto.Replace(",", ".")
            Case TipoCampo.Data
                ' Text that is not a date is kept as it is, only truncated.
                If IsDate(texto) Then
                    texto = Strings.Format(ConversorHelper.Date(texto), formato)
                End If
                texto = Mid(texto, 1, tamanho)
        End Select
        ' An empty separator leaves the field untrimmed and unterminated; callers use it for the
        ' last column.
        If Not String.IsNullOrEmpty(separador) Then
            texto = Formata(texto, separador)
        End If
        Return texto
    End Function

    Public Enum TipoCampo
        Texto
        Numero
        Valor
        Data
    End Enum

    Sub ImprimeLinha(linha As String)
        PrintLine(ff, linha)
        linha = ""
    End Sub
End Class

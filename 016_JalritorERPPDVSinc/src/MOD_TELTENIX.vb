''' <summary>
''' Builds fixed-width fields for export lines. The Decimal and Int32 overloads turn the value into
''' text and pass it to the String version. That version sizes the text by TipoCampo: it cuts and
''' space-pads text, zero-pads numbers, and reformats dates.
''' </summary>
Public Class MOD_TELTENIX

    Dim modi As New MOD_Modulo
    Property ff As Integer
    Enum TipoCampo
        Texto
        Numero
        Data
    End Enum

    Function Formata(valor As Decimal, tamanho As Integer, tipoCampo As TipoCampo, Optional formato As String = "") As String
        ' The decimal is passed through FormatHelper.Valor with 2 and 2, then
        ' ConversorHelper.SomenteNumeros, before it is padded like any number.
        Dim texto As String = ConversorHelper.SomenteNumeros(FormatHelper.Valor(valor, 2, 2))
        Return Formata(texto, tamanho, tipoCampo, formato)
    End Function

    Function Formata(valor As Int32, tamanho As Integer, tipoCampo As TipoCampo, Optional formato As String = "") As String
        Return Formata(valor.ToString, tamanho, tipoCampo, formato)
    End Function

    Function Formata(texto As String, tamanho As Integer, tipoCampo As TipoCampo, Optional formato As String = "") As String

        Select Case tipoCampo
            Case TipoCampo.Texto
                ' Text is cut first and then padded: "ABCDE" at 3 gives "ABC", and "AB" at 4 gives
                ' "AB" plus two spaces.
                texto = Mid(texto, 1, tamanho)
                texto = texto.PadRight(tamanho, " "c)
            Case TipoCampo.Numero
                texto = CStr(modi.RetornaZero(texto))
                If String.IsNullOrEmpty(formato) = False Then
                    texto = String.Format("{0:" & formato & "}", modi.RetornaZero(texto))
                End If
                ' PadLeft never shortens, so a number longer than tamanho is kept whole; 42 at
                ' width 4 becomes "0042".
                texto = texto.PadLeft(tamanho, "0"c)
            Case TipoCampo.Data
                If IsDate(texto) Then
                    texto = Format(CDate(texto), formato)
                End If
                texto = texto.PadLeft(tamanho, "0"c)
        End Select

        Return texto
    End Function

End Class

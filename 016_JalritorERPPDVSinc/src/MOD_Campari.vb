''' <summary>
''' Pads values to the fixed widths of the Campari files (clientes, estoques, força de vendas,
''' produtos, vendas), written line by line to the open file ff.
''' </summary>
Public Class MOD_Campari

    Dim modi As New MOD_Modulo
    Property ff As Integer
    Enum TipoCampo
        Texto
        Numero
        Data
    End Enum

    ''' <summary>
    ''' Texto is cut to tamanho and padded right with spaces. Numero gets formato when given and is
    ''' padded left with zeros. Data is formatted with formato when it is a date. A value left
    ''' unset counts as empty.
    ''' </summary>
    Function Formata(texto As String, tamanho As Integer, tipoCampo As TipoCampo, Optional formato As String = "") As String
        If texto Is Nothing Then texto = String.Empty

        Select Case tipoCampo
            Case TipoCampo.Texto
                texto = Mid(modi.RetiraCaracteresEspeciais(texto), 1, tamanho)
                texto = texto.PadRight(tamanho, " "c)
            Case TipoCampo.Numero
                If String.IsNullOrEmpty(formato) Then
                    texto = modi.SomenteNumeros(texto)
                Else
                    texto = Format(modi.RetornaZero(texto), formato)
                End If
                texto = texto.PadLeft(tamanho, "0"c)
            Case TipoCampo.Data
                If IsDate(texto) Then
                    texto = Format(CDate(texto), formato)
                End If
                texto = texto.PadLeft(tamanho, "0"c)
        End Select

        Return texto
    End Function

    Sub ImprimeLinha(Linha As String)
        PrintLine(ff, Linha)
    End Sub

End Class

''' <summary>
''' Formats fixed-width fields and writes lines to a file that was opened elsewhere under the file
''' number in ff. Formata cleans a value through the MOD_Modulo helper, cuts it to Tamanho and pads
''' it.
''' </summary>
Public Class MOD_DJPDV
    Dim modi As New MOD_Modulo

    Public Property ff As Integer

    Public Function Formata(Valor As String, Tamanho As Integer, Optional SomenteNumeros As Boolean = False) As String

        Valor = Trim(Valor)
        Valor = modi.RetiraCaracteresEspeciais(Valor, 0, "")

        If SomenteNumeros Then
            Valor = modi.SomenteNumeros(Valor).Replace(".", "").Replace(",", "")
        End If

        Valor = Mid(Valor, 1, Tamanho)

        ' Text pads right with spaces and numbers pad left with zeros. For example, "7" at size 3
        ' with SomenteNumeros becomes "007", if the helpers keep it unchanged.
        If (Valor.Length < Tamanho And SomenteNumeros = False) Then
            Valor = Valor.PadRight(Tamanho, CType(" ", Char))
        ElseIf (Valor.Length < Tamanho And SomenteNumeros = True) Then
            Valor = Valor.PadLeft(Tamanho, CType("0", Char))
        End If

        Return Valor

    End Function

    Public Sub ImprimeLinha(Linha As String)
        PrintLine(ff, Linha)
    End Sub

End Class

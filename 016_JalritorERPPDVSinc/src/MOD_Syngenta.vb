' Formata strips semicolons, trims, removes accents, optionally keeps only digits, cuts to Tamanho
' characters and prefixes a semicolon unless PrimeiraColuna. ImprimeLinha writes a finished line
' to file number ff, which the caller must open first.
Option Compare Text

Public Class MOD_Syngenta
    Dim modi As New MOD_Modulo
    Public Property ff As Integer
    Public Function Formata(Valor As String, Optional Tamanho As Integer = 254, Optional SomenteNumeros As Boolean = False, Optional PrimeiraColuna As Boolean = False) As String
        ' Semicolons are removed because they delimit the columns.
        Valor = Replace(Valor, ";", "")
        Valor = Trim(Valor)
        Valor = modi.TirarAcento(Valor)
        If SomenteNumeros Then
            Valor = modi.SomenteNumeros(Valor)
        End If
        Valor = Mid(Valor, 1, Tamanho)
        If Not PrimeiraColuna Then
            Valor = ";" & Valor
        End If
        Return Valor
    End Function

    Sub ImprimeLinha(Linha As String)
        PrintLine(ff, Linha)
        Linha = ""
    End Sub
End Class

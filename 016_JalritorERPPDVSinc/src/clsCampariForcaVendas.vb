' Writes the sales-force file: a header line with supplier data, then one fixed-width line per
' entry in Cabecalho.ForcaVendas linking a customer to its manager, supervisor and seller codes
' and names. Lines go to a ".tmp" file that is renamed to Cabecalho.Arquivo only after it is
' closed without error.
Imports System.IO

Public Class clsCampariForcaVendas
    Dim modiCam As New MOD_Campari
    Dim ff As Integer
    Dim Linha As String

    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegisto As String
        Public Identificador As String
        Public CNPJFornecedor As String
        Public ForcaVendas As New iForcaVendas
    End Class
    Public Class iForcaVendas
        Public Itens As New ArrayList
        Public Sub Add(cForcaVendas As cForcaVendas)
            Me.Itens.Add(cForcaVendas)
        End Sub
    End Class

    Public Class cForcaVendas
        Public TipoRegistro As String
        Public CNPJAgenteDistribuicao As String
        Public IdentificacaoCliente As String
        Public CodigoGerente As String
        Public NomeGerente As String
        Public CodigoSupervisor As String
        Public NomeSupervisor As String
        Public CodigoVendedor As String
        Public NomeVendedor As String
    End Class


    Public Cabecalho As New cCabecalho
    Public ForcaVendas As New iForcaVendas

    Public Function Gerar() As String
        ff = FreeFile()
        ' ".txt" in Arquivo becomes ".tmp", e.g. "fv.txt" becomes "fv.tmp"; Output mode truncates
        ' a leftover temp file.
        FileOpen(ff, Me.Cabecalho.Arquivo.Replace(".txt", ".tmp"), OpenMode.Output)
        Try
        modiCam.ff = ff

        Linha = modiCam.Formata(Me.Cabecalho.TipoRegisto, 1, MOD_Campari.TipoCampo.Texto, "")
        Linha &= modiCam.Formata(Me.Cabecalho.Identificador, 7, MOD_Campari.TipoCampo.Texto, "")
        Linha &= modiCam.Formata(Me.Cabecalho.CNPJFornecedor, 14, MOD_Campari.TipoCampo.Numero, "")
        PrintLine(ff, Linha)
        ' Entries are written in the order they were added; with none, the file holds just the
        ' header.
        For Each FV As cForcaVendas In Me.Cabecalho.ForcaVendas.Itens
            Linha = modiCam.Formata(FV.TipoRegistro, 1, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(FV.CNPJAgenteDistribuicao, 14, MOD_Campari.TipoCampo.Numero, "")
            Linha &= modiCam.Formata(FV.IdentificacaoCliente, 18, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(FV.CodigoGerente, 13, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(FV.NomeGerente, 50, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(FV.CodigoSupervisor, 13, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(FV.NomeSupervisor, 50, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(FV.CodigoVendedor, 20, MOD_Campari.TipoCampo.Texto, "")
            ' Item widths add up to 229; only CNPJAgenteDistribuicao is a numeric field, and the
            ' rest are text without masks.
            Linha &= modiCam.Formata(FV.NomeVendedor, 50, MOD_Campari.TipoCampo.Texto, "")
            PrintLine(ff, Linha)
        Next
        Finally
            ' Closing happens before the rename; an exception while writing bypasses the move, so
            ' the temp file stays behind.
            FileClose(ff)
        End Try
        ' Throws if Arquivo already exists.
        File.Move(Me.Cabecalho.Arquivo.Replace(".txt", ".tmp"), Me.Cabecalho.Arquivo)

        Return String.Empty
    End Function
End Class

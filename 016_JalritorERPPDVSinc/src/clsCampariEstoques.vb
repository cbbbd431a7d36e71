' Writes a stock file in the same fixed-width layout: a header line with supplier data and a stock
' date, then one line per stock entry from Cabecalho.Estoques. Lines are written under a ".tmp"
' name and renamed to Cabecalho.Arquivo once the file is closed. Each value goes through
' MOD_Campari.Formata with its width, kind and mask.
Imports System.IO

Public Class clsCampariEstoques
    Dim modiCam As New MOD_Campari
    Dim ff As Integer
    Dim Linha As String

    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegisto As String
        Public Identificador As String
        Public CNPJFornecedor As String
        Public DataEstoque As String
        Public Estoques As New iEstoques
    End Class
    Public Class iEstoques
        Public Itens As New ArrayList
        Public Sub Add(cEstoques As cEstoques)
            Me.Itens.Add(cEstoques)
        End Sub
    End Class
    Public Class cEstoques
        Public TipoRegistro As String
        Public CNPJAgenteDistribuicao As String
        Public CodigoProduto As String
        Public QuantidadeEstoque As String
        Public CodigoLote As String
        Public ValidadeLote As String
        Public TipoUnidade As String
    End Class
    Public Cabecalho As New cCabecalho
    Public Estoques As New iEstoques

    Public Function Gerar() As String
        ff = FreeFile()
        ' As in the other Campari writers, the temp path swaps ".txt" for ".tmp", and File.Move
        ' below fails if the final file already exists.
        FileOpen(ff, Me.Cabecalho.Arquivo.Replace(".txt", ".tmp"), OpenMode.Output)
        modiCam.ff = ff
        Try

        Linha = modiCam.Formata(Me.Cabecalho.TipoRegisto, 1, MOD_Campari.TipoCampo.Texto, "")
        Linha &= modiCam.Formata(Me.Cabecalho.Identificador, 7, MOD_Campari.TipoCampo.Texto, "")
        Linha &= modiCam.Formata(Me.Cabecalho.CNPJFornecedor, 14, MOD_Campari.TipoCampo.Numero, "")
        ' Dates are passed as Data fields with the "yyyyMMdd" mask in 8 positions, both here and
        ' for ValidadeLote.
        Linha &= modiCam.Formata(Me.Cabecalho.DataEstoque, 8, MOD_Campari.TipoCampo.Data, "yyyyMMdd")
        PrintLine(ff, Linha)
        For Each Estoque As cEstoques In Me.Cabecalho.Estoques.Itens

            Linha = modiCam.Formata(Estoque.TipoRegistro, 1, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(Estoque.CNPJAgenteDistribuicao, 14, MOD_Campari.TipoCampo.Numero, "")
            Linha &= modiCam.Formata(Estoque.CodigoProduto, 14, MOD_Campari.TipoCampo.Texto, "")
            ' Quantity gets 20 positions with four decimal places in its mask; the item widths add
            ' up to 74.
            Linha &= modiCam.Formata(Estoque.QuantidadeEstoque, 20, MOD_Campari.TipoCampo.Numero, "000000000000000.0000")
            Linha &= modiCam.Formata(Estoque.CodigoLote, 13, MOD_Campari.TipoCampo.Texto, "")
            Linha &= modiCam.Formata(Estoque.ValidadeLote, 8, MOD_Campari.TipoCampo.Data, "yyyyMMdd")
            Linha &= modiCam.Formata(Estoque.TipoUnidade, 4, MOD_Campari.TipoCampo.Numero, "")
            PrintLine(ff, Linha)
        Next
        Finally
            ' Runs on success or failure; an exception skips the rename and reaches the caller.
            FileClose(ff)
        End Try
        File.Move(Me.Cabecalho.Arquivo.Replace(".txt", ".tmp"), Me.Cabecalho.Arquivo)
        ' Always empty.
        Return String.Empty
    End Function
End Class

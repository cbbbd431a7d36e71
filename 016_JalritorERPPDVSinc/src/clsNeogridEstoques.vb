''' <summary>
''' Writes one sequential text file per queued header, each holding a header line followed by one
''' line per stock record. Callers fill Cabecalho with cCabecalho entries that carry the output path
''' and their cEstoques list, then call Gerar. Gerar builds each line by joining MOD_Neogrid.Formata
''' results with a fixed size per field. The formatter, file number and line buffer are shared
''' fields, reset for each file.
''' </summary>
Public Class clsNeogridEstoques

    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegisto As String
        Public Identificacao As String
        Public Versao As String
        Public NumeroRelatorio As String
        Public DataHoraEmissao As String
        Public DataInicial As String
        Public DataFinal As String
        Public CNPJEmissor As String
        Public CNPJDestinatario As String
        ''' <summary>
        ''' Starts empty; a header with no stock records still produces its file with just the
        ''' header line.
        ''' </summary>
        Public Estoques As New iEstoques
    End Class

    Public Class iCabecalho
        Public Itens As New ArrayList
        Public Sub ADD(cCabecalho As cCabecalho)
            Me.Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class cEstoques
        Public TipoRegistro As String
        Public DataHoraEstoque As String
        Public CodProduto As String
        Public QuantidadeEstoque As String
        Public QuantidadeTransito As String
    End Class

    Public Class iEstoques
        Public Itens As New ArrayList
        Public Sub ADD(cEstoques As cEstoques)
            Me.Itens.Add(cEstoques)
        End Sub
    End Class

#Region "Objetos Principais"
    Public Cabecalho As New iCabecalho
#End Region

#Region "Declaracoes"
    Dim modiNeo As New MOD_Neogrid
    Dim ff As Integer
    Dim Linha As String
#End Region

    Public Function Gerar() As String
        For Each cCabecalho As cCabecalho In Cabecalho.Itens
            ' FileOpen stays outside the Try, so an open that fails is never followed by
            ' FileClose. An existing file at Arquivo is overwritten.
            ff = FreeFile()
            FileOpen(ff, cCabecalho.Arquivo, OpenMode.Output)
            Try
            ' The file number is handed to modiNeo before printing, because ImprimeLinha is given
            ' only the line text.
            modiNeo.ff = ff

            ' The header sizes sum to 2+6+3+20+12+8+8+14+14 = 87; the two 8-sized date fields are
            ' what set it apart from the customer and product headers.
            Linha = modiNeo.Formata(cCabecalho.TipoRegisto, 2, False, True)
            Linha &= modiNeo.Formata(cCabecalho.Identificacao, 6)
            Linha &= modiNeo.Formata(cCabecalho.Versao, 3)
            Linha &= modiNeo.Formata(cCabecalho.NumeroRelatorio, 20)
            Linha &= modiNeo.Formata(cCabecalho.DataHoraEmissao, 12)
            Linha &= modiNeo.Formata(cCabecalho.DataInicial, 8)
            Linha &= modiNeo.Formata(cCabecalho.DataFinal, 8)
            Linha &= modiNeo.Formata(cCabecalho.CNPJEmissor, 14)
            Linha &= modiNeo.Formata(cCabecalho.CNPJDestinatario, 14)

            modiNeo.ImprimeLinha(Linha)

            For Each cEstoque As cEstoques In cCabecalho.Estoques.Itens
                ' The stock field sizes sum to 2+12+20+254+254 = 542, because both quantities are
                ' passed with size 254.
                Linha = modiNeo.Formata(cEstoque.TipoRegistro, 2, False, True)
                Linha &= modiNeo.Formata(cEstoque.DataHoraEstoque, 12)
                Linha &= modiNeo.Formata(cEstoque.CodProduto, 20)
                Linha &= modiNeo.Formata(cEstoque.QuantidadeEstoque, 254)
                Linha &= modiNeo.Formata(cEstoque.QuantidadeTransito, 254)

                modiNeo.ImprimeLinha(Linha)
            Next
            Finally
                ' This closes the file whether the loop finishes or throws, freeing the number for
                ' the next FreeFile call.
                FileClose(ff)
            End Try
        Next
        ' An empty string is the only value returned; errors propagate as exceptions.
        Return ""
    End Function
End Class

''' <summary>
''' Writes one sequential text file per queued header: a header line, then one line per product in
''' insertion order. Callers add cCabecalho entries to Cabecalho, set Arquivo and fill Produtos,
''' then call Gerar. Each line is built by joining MOD_Neogrid.Formata results, each field with its
''' own fixed size. The header layout matches the customer export, with 71 as the sum of its sizes.
''' Formatter, file number and line buffer are shared fields reused across files.
''' </summary>
Public Class clsNeogridProdutos

    Public Class cCabecalho
        Public Arquivo As String
        Public TipoRegistro As String
        Public Identificacao As String
        Public Versao As String
        Public NumeroRelatorio As String
        Public DataHoraEmissao As String
        Public CNPJEmissor As String
        Public CNPJDestinatario As String
        ''' <summary>
        ''' Every header owns a separate product list; leaving it empty gives a file with only the
        ''' header line.
        ''' </summary>
        Public Produtos As New iProdutos
    End Class

    Public Class iCabecalho
        Public Itens As New ArrayList
        Public Sub ADD(cCabecalho As cCabecalho)
            Me.Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iProdutos
        Public Itens As New ArrayList
        Public Sub ADD(cProdutos As cProdutos)
            Me.Itens.Add(cProdutos)
        End Sub
    End Class

    Public Class cProdutos
        Public TipoRegisto As String
        Public CNPJFornecedor As String
        Public CodProduto As String
        Public CodBarras As String
        Public TipoItem As String
        Public QuantidadeEmbalagem As String
        Public PrecoUnidade As String
        Public DescricaoInterna As String
        Public Status As String
    End Class

#Region "Objetos Principais"
    ''' <summary>
    ''' Gerar iterates this list and casts each element to cCabecalho, so anything else placed
    ''' directly in Itens throws there.
    ''' </summary>
    Public Cabecalho As New iCabecalho
#End Region

#Region "Declaracoes"
    Dim modiNeo As New MOD_Neogrid
    Dim ff As Integer
    Dim Linha As String
#End Region

    Public Function Gerar() As String
        For Each cCabecalho As cCabecalho In Cabecalho.Itens
            ff = FreeFile()
            ' Opening outside the Try keeps FileClose from running on a number that failed to
            ' open. Output mode truncates an existing file.
            FileOpen(ff, cCabecalho.Arquivo, OpenMode.Output)
            Try
            ' This must precede the first ImprimeLinha, since the printer receives only the text
            ' and this file's number is stored on modiNeo.
            modiNeo.ff = ff

            Linha = modiNeo.Formata(cCabecalho.TipoRegistro, 2, False, True)
            Linha &= modiNeo.Formata(cCabecalho.Identificacao, 6)
            Linha &= modiNeo.Formata(cCabecalho.Versao, 3)
            Linha &= modiNeo.Formata(cCabecalho.NumeroRelatorio, 20)
            Linha &= modiNeo.Formata(cCabecalho.DataHoraEmissao, 12)
            Linha &= modiNeo.Formata(cCabecalho.CNPJEmissor, 14)
            Linha &= modiNeo.Formata(cCabecalho.CNPJDestinatario, 14)

            modiNeo.ImprimeLinha(Linha)

            For Each cProdutos As cProdutos In cCabecalho.Produtos.Itens
                ' The product field sizes sum to 2+14+20+14+2+254+254+100+2 = 662; package
                ' quantity and unit price each use 254.
                Linha = modiNeo.Formata(cProdutos.TipoRegisto, 2, False, True)
                Linha &= modiNeo.Formata(cProdutos.CNPJFornecedor, 14)
                Linha &= modiNeo.Formata(cProdutos.CodProduto, 20)
                Linha &= modiNeo.Formata(cProdutos.CodBarras, 14)
                Linha &= modiNeo.Formata(cProdutos.TipoItem, 2)
                Linha &= modiNeo.Formata(cProdutos.QuantidadeEmbalagem, 254)
                Linha &= modiNeo.Formata(cProdutos.PrecoUnidade, 254)
                Linha &= modiNeo.Formata(cProdutos.DescricaoInterna, 100)
                Linha &= modiNeo.Formata(cProdutos.Status, 2)

                modiNeo.ImprimeLinha(Linha)
            Next
            Finally
                ' The Finally closes the file even when a product line fails, so the exception
                ' leaves no file number open.
                FileClose(ff)
            End Try
        Next
        ' Gerar returns an empty string after the last file is closed.
        Return ""
    End Function
End Class

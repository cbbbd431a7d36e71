''' <summary>
''' Writes one sequential text file per queued header, with three nesting levels. There is a header
''' line, then for each invoice in the header's Notas its own line, followed at once by the lines of
''' that invoice's items. Callers fill Cabecalho, each entry's Notas and each note's ItensNotas,
''' then call Gerar. Every line joins MOD_Neogrid.Formata results with a fixed size per field. The
''' output order therefore mirrors the nesting: header, note 1, its items, note 2, its items, and so
''' on. The formatter, file number and line buffer are shared fields overwritten for each file and
''' record.
''' </summary>
Public Class clsNeogridVendas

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
        ''' Gerar reads invoices only from this per-header list. An empty list leaves just the
        ''' header line in the file.
        ''' </summary>
        Public Notas As New iNotas
    End Class

    Public Class iCabecalho
        Public Itens As New ArrayList
        Public Sub ADD(cCabecalho As cCabecalho)
            Me.Itens.Add(cCabecalho)
        End Sub
    End Class

    Public Class iNotas
        Public Itens As New ArrayList
        Public Sub ADD(cNotas As cNotas)
            Me.Itens.Add(cNotas)
        End Sub
    End Class

    Public Class cNotas
        Public TipoRegistro As String
        Public TipoFaturamento As String
        Public Numero As String
        Public Serie As String
        Public Tipo As String
        Public DataEmissao As String
        Public CodVendedor As String
        Public CodCliente As String
        Public UFEmissor As String
        Public CEPEmissor As String
        Public UFDestinatario As String
        Public CEPDestinatario As String
        Public TipoFrete As String
        Public DiasPagamento As String
        ''' <summary>
        ''' Each invoice carries its own item list, printed right after that invoice's line. A note
        ''' with no items prints as a single line.
        ''' </summary>
        Public ItensNotas As New iItensNota
    End Class

    Public Class iItensNota
        Public Itens As New ArrayList
        Public Sub ADD(cItensNota As cItensNota)
            Me.Itens.Add(cItensNota)
        End Sub
    End Class

    Public Class cItensNota
        Public TipoRegistro As String
        Public NumeroNota As String
        Public SerieNota As String
        Public TipoNota As String
        Public CodProduto As String
        Public QuantidadeVenda As String
        Public PrecoUnitarioBruto As String
        Public Bonificacao As String
        Public ValorTotalBruto As String
        Public ValorTotalLiquido As String
        Public ValorIPI As String
        Public ValorPisCofins As String
        Public ValorSubstituicaoTributaria As String
        Public ValorICMS As String
        Public ValorDesconto As String
    End Class

#Region "Objetos Principais"
    ''' <summary>
    ''' Gerar iterates only these headers and casts each element to cCabecalho. An element of
    ''' another type placed directly in Itens throws InvalidCastException.
    ''' </summary>
    Public Cabecalho As New iCabecalho
    Public Notas As New iNotas
    Public ItensNota As New iItensNota
#End Region

#Region "Declaracoes"
    Dim modiNeo As New MOD_Neogrid
    Dim ff As Integer
    Dim Linha As String
#End Region

    Public Function Gerar() As String
        For Each cCabecalho As cCabecalho In Cabecalho.Itens
            ff = FreeFile()
            ' FileOpen stays outside the Try so that a failed open never reaches FileClose. Output
            ' mode replaces any existing file at Arquivo.
            FileOpen(ff, cCabecalho.Arquivo, OpenMode.Output)
            Try
            ' ImprimeLinha takes only the text, so modiNeo.ff is set to this file's number before
            ' the header, note and item lines are printed.
            modiNeo.ff = ff

            ' The header sizes sum to 2+6+3+20+12+8+8+14+14 = 87, the same layout as the stock
            ' export.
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

            For Each cNotas As cNotas In cCabecalho.Notas.Itens
                ' The invoice field sizes sum to 2+2+20+3+2+12+20+20+2+8+2+8+3+3 = 107.
                Linha = modiNeo.Formata(cNotas.TipoRegistro, 2, False, True)
                Linha &= modiNeo.Formata(cNotas.TipoFaturamento, 2)
                Linha &= modiNeo.Formata(cNotas.Numero, 20)
                Linha &= modiNeo.Formata(cNotas.Serie, 3)
                Linha &= modiNeo.Formata(cNotas.Tipo, 2)
                Linha &= modiNeo.Formata(cNotas.DataEmissao, 12)
                Linha &= modiNeo.Formata(cNotas.CodVendedor, 20)
                Linha &= modiNeo.Formata(cNotas.CodCliente, 20)
                Linha &= modiNeo.Formata(cNotas.UFEmissor, 2)
                Linha &= modiNeo.Formata(cNotas.CEPEmissor, 8)
                Linha &= modiNeo.Formata(cNotas.UFDestinatario, 2)
                Linha &= modiNeo.Formata(cNotas.CEPDestinatario, 8)
                Linha &= modiNeo.Formata(cNotas.TipoFrete, 3)
                Linha &= modiNeo.Formata(cNotas.DiasPagamento, 3)

                ' The note line is printed before its items are walked, which keeps every item
                ' directly under its own invoice in the file.
                modiNeo.ImprimeLinha(Linha)

                For Each cItensnota As cItensNota In cNotas.ItensNotas.Itens
                    ' The item sizes sum to 2+20+3+2+30+254+254+1+7×254 = 2344. Bonificacao is the
                    ' single field passed with size 1.
                    Linha = modiNeo.Formata(cItensnota.TipoRegistro, 2, False, True)
                    ' The item's own NumeroNota, SerieNota and TipoNota are written here; nothing
                    ' fills them from the parent note, so callers must set them on each item.
                    Linha &= modiNeo.Formata(cItensnota.NumeroNota, 20)
                    Linha &= modiNeo.Formata(cItensnota.SerieNota, 3)
                    Linha &= modiNeo.Formata(cItensnota.TipoNota, 2)
                    Linha &= modiNeo.Formata(cItensnota.CodProduto, 30)
                    Linha &= modiNeo.Formata(cItensnota.QuantidadeVenda, 254)
                    Linha &= modiNeo.Formata(cItensnota.PrecoUnitarioBruto, 254)
                    Linha &= modiNeo.Formata(cItensnota.Bonificacao, 1)
                    Linha &= modiNeo.Formata(cItensnota.ValorTotalBruto, 254)
                    Linha &= modiNeo.Formata(cItensnota.ValorTotalLiquido, 254)
                    Linha &= modiNeo.Formata(cItensnota.ValorIPI, 254)
                    Linha &= modiNeo.Formata(cItensnota.ValorPisCofins, 254)
                    Linha &= modiNeo.Formata(cItensnota.ValorSubstituicaoTributaria, 254)
                    Linha &= modiNeo.Formata(cItensnota.ValorICMS, 254)
                    Linha &= modiNeo.Formata(cItensnota.ValorDesconto, 254)

                    modiNeo.ImprimeLinha(Linha)
                Next
            Next
            Finally
                ' This closes the file even when a note or item line throws partway through,
                ' releasing the number before the exception propagates.
                FileClose(ff)
            End Try
        Next
        ' Gerar returns an empty string whenever it completes; failures reach the caller as
        ' exceptions.
        Return ""
    End Function
End Class

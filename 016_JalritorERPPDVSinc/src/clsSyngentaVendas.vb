''' <summary>
''' Writes a header-less sales file through MOD_Syngenta. The first item opens the file at its
''' Arquivo path, and every item becomes one 18-field line. Dates, quantities and amounts are passed
''' on exactly as the caller stored them, because Gerar does no parsing of its own. When there are
''' no items, no file is opened.
''' </summary>
Public Class clsSyngentaVendas

    Public ItensNota As New iItensNota
    Private modiSyn As New MOD_Syngenta
    Private ff As Integer
    Private Linha As String

    Public Function Gerar() As String

        Dim Pri As Boolean = True

        Try
        ' Each ArrayList element is cast to cItensNota, and an element of any other type throws
        ' InvalidCastException. Finally still runs FileClose.
        For Each Item As clsSyngentaVendas.cItensNota In ItensNota.Itens

            If Pri Then
                ff = FreeFile()
                Dim NomeArquivo As String = (Item.Arquivo)
                FileOpen(ff, NomeArquivo, OpenMode.Output)
                modiSyn.ff = ff

                Pri = False
            End If

            ' NumeroNota and Serie get 20 as their second argument. The first field alone passes
            ' True as the fourth argument.
            Linha = modiSyn.Formata(Item.NumeroNota, 20, False, True)           'NumeroNota
            Linha &= modiSyn.Formata(Item.Serie, 20, False, False)              'Serie
            Linha &= modiSyn.Formata(Item.CFOP, 254, False, False)              'CFOP
            Linha &= modiSyn.Formata(Item.DataEmissao, 254, False, False)              'DataEmissao
            Linha &= modiSyn.Formata(Item.DataVencimento, 254, False, False)              'DataVencimento
            Linha &= modiSyn.Formata(Item.TipoPagamento, 254, False, False)              'TipoPagamento
            ' CodCidadeIBGECliente gets 7 as its second argument and CidadeCliente gets 50.
            Linha &= modiSyn.Formata(Item.CodCidadeIBGECliente, 7, False, False)              'CodCidadeIBGECliente
            Linha &= modiSyn.Formata(Item.CidadeCliente, 50, False, False)              'CidadeCliente
            ' Cultura is written after CidadeCliente, although cItensNota declares it first. The
            ' order of these lines, not the order in the class, sets the columns.
            Linha &= modiSyn.Formata(Item.Cultura, 254, False, False)              'Cultura
            Linha &= modiSyn.Formata(Item.CPFCNPJCliente, 254, False, False)              'CPFCNPJCliente
            Linha &= modiSyn.Formata(Item.CodigoConsumidor, 254, False, False)              'CodigoConsumidor
            Linha &= modiSyn.Formata(Item.CodProdutos, 254, False, False)              'CodProdutos
            Linha &= modiSyn.Formata(Item.CNPJEmpresa, 254, False, False)              'CNPJEmpresa
            Linha &= modiSyn.Formata(Item.QuantidadeLiquida, 254, False, False)              'QuantidadeLiquida
            Linha &= modiSyn.Formata(Item.QuantidadeEstorno, 254, False, False)              'QuantidadeEstorno
            Linha &= modiSyn.Formata(Item.ValorTotal, 254, False, False)              'ValorTotal
            Linha &= modiSyn.Formata(Item.ValorTotalSemImposto, 254, False, False)              'ValorTotalSemImposto
            Linha &= modiSyn.Formata(Item.ValorImpostos, 254, False, False)              'ValorImpostos

            ' Every line goes to the file number that was set on modiSyn when the first item was
            ' seen.
            modiSyn.ImprimeLinha(Linha)

        Next

        Finally
            FileClose(ff)
        End Try

        Gerar = ""

    End Function

    Public Class iItensNota
        Public Itens As New ArrayList
        ''' <summary>
        ''' Items are written in the order in which ADD appends them.
        ''' </summary>
        Public Sub ADD(cItensNota As cItensNota)
            Itens.Add(cItensNota)
        End Sub
    End Class

    Public Class cItensNota
        Public Arquivo As String
        Public NumeroNota As String
        Public Serie As String
        Public CFOP As String
        Public DataEmissao As String
        Public DataVencimento As String
        Public TipoPagamento As String
        Public CodCidadeIBGECliente As String
        Public Cultura As String
        Public CidadeCliente As String
        Public CPFCNPJCliente As String
        Public CodigoConsumidor As String
        Public CodProdutos As String
        Public CNPJEmpresa As String
        Public QuantidadeLiquida As String
        Public QuantidadeEstorno As String
        Public ValorTotal As String
        Public ValorTotalSemImposto As String
        Public ValorImpostos As String
    End Class

End Class

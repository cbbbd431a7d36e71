''' <summary>
''' Writes the pre-sales of the ERP for the DJPDV till: one fixed-width "C" line per pre-sale and one
''' "I" line per item, in PREVENDA&lt;CodControlePreVendaDJPDV&gt;.txt. Like the other DJPDV files, it is
''' written in GERACAO\ and then moved into DiretorioGravacaoDJPDV.
''' </summary>
Public Class clsDJPDVPreVenda

    ''' <summary>
    ''' Filled by the caller before Gerar; each entry becomes one "C" line, in list order.
    ''' </summary>
    Public ListaPreVenda As New List(Of cPreVenda)
    ''' <summary>
    ''' Matched to headers by NumeroPreVenda; an item whose number matches no header is never
    ''' written.
    ''' </summary>
    Public ListaPreVendaItens As New List(Of cPreVendaItens)
    ''' <summary>
    ''' Reloaded from the configuration file at each Gerar, so a setting saved by another screen is
    ''' used on the next run.
    ''' </summary>
    Private conf As New Entidades.Configuracoes
    ''' <summary>
    ''' Owns the file number ff that ImprimeLinha writes to; Formata's third argument is True for
    ''' the numeric and date fields and False for the text fields.
    ''' </summary>
    Private modiDJPDV As New MOD_DJPDV

    Public Sub Gerar()

        Dim linha As String = String.Empty
        ' Has to run before the name and path below, which both come from conf.
        Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(conf, Entidades.Enumerados.pathArquivo.Configuracao)

        ' The counter is padded to six digits, so CodControlePreVendaDJPDV 42 gives
        ' PREVENDA000042.txt; a counter above six digits keeps all its digits.
        Dim nomeArquivo As String = "PREVENDA" & Format(conf.CodControlePreVendaDJPDV, "000000") & ".txt"
        modiDJPDV.ff = FreeFile()
        ' DiretorioGravacaoDJPDV is joined without a separator, so it must end with "\", and the
        ' GERACAO subfolder must already exist; OpenMode.Output empties any file already there.
        Dim arq As String = conf.DiretorioGravacaoDJPDV & "GERACAO\" & nomeArquivo
        FileOpen(modiDJPDV.ff, arq, OpenMode.Output)
        ' If any field throws (a Cliente or Produto left Nothing, for instance), Finally still
        ' closes the file, the exception propagates, the move below is skipped and the partial
        ' file stays in GERACAO.
        Try

        For Each PreVenda In ListaPreVenda

            linha = "C"
            linha &= modiDJPDV.Formata(PreVenda.NumeroPreVenda, 10, True)
            ' "ddMMyyyyHHmm" is always twelve characters, matching the field width.
            linha &= modiDJPDV.Formata(PreVenda.DataHoraEmissao.ToString("ddMMyyyyHHmm"), 12, True)
            linha &= modiDJPDV.Formata(PreVenda.CodCliente, 20, False)
            linha &= modiDJPDV.Formata(PreVenda.Cliente.CPF_CNPJ, 20, False)
            linha &= modiDJPDV.Formata(PreVenda.Cliente.Nome, 50, False)
            linha &= modiDJPDV.Formata(PreVenda.CodVendedor, 6, False)
            ' Format "0.00" uses the current culture, so 1234.5 becomes "1234.50" with that
            ' culture's decimal separator.
            linha &= modiDJPDV.Formata(Format(PreVenda.SubTotal, "0.00"), 12, True)
            linha &= modiDJPDV.Formata(Format(PreVenda.ValorDesconto, "0.00"), 12, True)
            linha &= modiDJPDV.Formata(Format(PreVenda.ValorAcrescimo, "0.00"), 12, True)
            linha &= modiDJPDV.Formata(Format(PreVenda.TotaldeItens, "0.00"), 12, True)
            linha &= modiDJPDV.Formata(PreVenda.Observacoes, 80, False)
            modiDJPDV.ImprimeLinha(linha)

            ' The whole item list is scanned for each header, so items come out in their list
            ' order under their own header.
            For Each Item In ListaPreVendaItens.Where(Function(x) x.NumeroPreVenda = PreVenda.NumeroPreVenda)
                linha = "I"
                linha &= modiDJPDV.Formata(Item.NumeroPreVenda, 10, True)
                linha &= modiDJPDV.Formata(Item.CodProduto, 20, False)
                linha &= modiDJPDV.Formata(Item.Produto.DescricaoProduto, 40, False)
                linha &= modiDJPDV.Formata(Item.NCM, 20, False)
                ' Quantity and unit price keep three decimals (2.5 becomes "2.500"); money fields
                ' keep two.
                linha &= modiDJPDV.Formata(Format(Item.Quantidade, "0.000"), 12, True)
                linha &= modiDJPDV.Formata(Format(Item.PrecoUnitario, "0.000"), 12, True)
                linha &= modiDJPDV.Formata(Format(Item.ValorDesconto, "0.00"), 12, True)
                linha &= modiDJPDV.Formata(Format(Item.ValorAcrescimo, "0.00"), 12, True)
                linha &= modiDJPDV.Formata(Format(Item.TotalLiquido, "0.00"), 12, True)
                linha &= modiDJPDV.Formata(Item.Produto.SituacaoTributaria, 1, False)
                linha &= modiDJPDV.Formata(Format(Item.Produto.ICMS, "0.00"), 4, True)
                modiDJPDV.ImprimeLinha(linha)
            Next
        Next

        Finally
            ' The file must be closed before it can be moved.
            FileClose(modiDJPDV.ff)
        End Try

        ' File.Move throws when the target exists, so an earlier file of the same name is deleted
        ' first; the till's folder only ever receives the finished file.
        If System.IO.File.Exists(conf.DiretorioGravacaoDJPDV & nomeArquivo) Then
            System.IO.File.Delete(conf.DiretorioGravacaoDJPDV & nomeArquivo)
        End If
        System.IO.File.Move(arq, conf.DiretorioGravacaoDJPDV & nomeArquivo)

    End Sub

    ''' <summary>
    ''' Cliente must be set: its CPF_CNPJ and Nome are read for the "C" line.
    ''' </summary>
    Public Class cPreVenda
        Public NumeroPreVenda As Integer
        Public DataHoraEmissao As Date
        Public CodCliente As Integer
        Public CodVendedor As String
        Public Observacoes As String
        Public SubTotal As Decimal
        Public ValorDesconto As Decimal
        Public ValorAcrescimo As Decimal
        Public TotaldeItens As Decimal
        Public Cliente As clsDJPDVClientes.cClientes
    End Class

    ''' <summary>
    ''' Produto must be set: its description, tax situation and ICMS rate are read for the "I" line.
    ''' </summary>
    Public Class cPreVendaItens
        Public NumeroPreVenda As Integer
        Public CodProduto As Integer
        Public NCM As String
        Public Quantidade As Decimal
        Public PrecoUnitario As Decimal
        Public ValorDesconto As Decimal
        Public ValorAcrescimo As Decimal
        Public TotalLiquido As Decimal
        Public Produto As clsDJPDVProdutos.cProdutos
    End Class

End Class

''' <summary>
''' Writes ListaProdutos to PRODUTO.txt, one fixed-width line per product, built by joining Formata
''' calls whose order sets the columns. Gerar loads the settings into conf for the output directory.
''' It stores a free file number in modiDJPDV.ff so ImprimeLinha and FileClose share it. It writes
''' to the GERACAO subfolder and, once the file is closed, replaces PRODUTO.txt with it. Most
''' columns are constant blanks or zeros; the product-specific ones are code, description, unit,
''' price, tax fields, status, NCM, stock, CEST and the stock-control flag.
''' </summary>
Public Class clsDJPDVProdutos

    Public ListaProdutos As New List(Of cProdutos)
    Private conf As New Entidades.Configuracoes
    Private modiDJPDV As New MOD_DJPDV

    Public Sub Gerar()

        Dim linha As String = String.Empty
        Entidades.Serializacao(Of Entidades.Configuracoes).Deserialize(conf, Entidades.Enumerados.pathArquivo.Configuracao)

        modiDJPDV.ff = FreeFile()
        Dim arq As String = conf.DiretorioGravacaoDJPDV & "GERACAO\PRODUTO.txt"
        FileOpen(modiDJPDV.ff, arq, OpenMode.Output)
        Try

        For Each Produto In ListaProdutos
            'Produto
            linha = modiDJPDV.Formata(Produto.Codigo, 20, False)
            ' The product code fills both of the first two 20-wide fields.
            linha &= modiDJPDV.Formata(Produto.Codigo, 20, False)
            linha &= modiDJPDV.Formata(Produto.DescricaoProduto, 40, False)
            linha &= modiDJPDV.Formata(" ", 20, False)
            linha &= modiDJPDV.Formata(Produto.UnidadeVenda, 4, False)
            ' The price is formatted with three decimals, so 12.5 becomes 12.500 (with the current
            ' culture's decimal separator), before going into a 12-wide field.
            linha &= modiDJPDV.Formata(Format(Produto.PrecoVenda, "0.000"), 12, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata(Produto.SituacaoTributaria, 1, False)
            linha &= modiDJPDV.Formata(Format(Produto.ICMS, "0.00"), 4, True)
            linha &= modiDJPDV.Formata(" ", 65, False)
            linha &= modiDJPDV.Formata(" ", 1, False)
            linha &= modiDJPDV.Formata(" ", 1, False)
            linha &= modiDJPDV.Formata(" ", 1, False)
            linha &= modiDJPDV.Formata(" ", 1, False)
            linha &= modiDJPDV.Formata(" ", 1, False)
            linha &= modiDJPDV.Formata(" ", 6, False)
            linha &= modiDJPDV.Formata(" ", 30, False)
            linha &= modiDJPDV.Formata(" ", 6, False)
            linha &= modiDJPDV.Formata(" ", 30, False)
            linha &= modiDJPDV.Formata(" ", 6, False)
            linha &= modiDJPDV.Formata(" ", 30, False)
            linha &= modiDJPDV.Formata(" ", 6, False)
            linha &= modiDJPDV.Formata(" ", 30, False)
            linha &= modiDJPDV.Formata(0, 6, True)


            ' An inactive product gets the literal -00001, six characters, the same width as the
            ' zero written for active ones, so the NCM column that follows stays in place.
            If Produto.FlagAtivo = False Then 'DELETADO
                linha &= "-00001"
            Else
                linha &= modiDJPDV.Formata("0", 6, True)
            End If

            linha &= modiDJPDV.Formata(Produto.NCM, 20, False)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata(" ", 20, False)
            linha &= modiDJPDV.Formata(" ", 20, False)
            linha &= modiDJPDV.Formata(" ", 20, False)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("0", 6, True)
            linha &= modiDJPDV.Formata("N", 1, False)
            linha &= modiDJPDV.Formata(Format(Produto.QuantidadeEstoque, "0.000"), 12, True)
            linha &= modiDJPDV.Formata("0", 3, True)
            ' A null or empty CEST writes a blank 7-wide field through the False variant, so
            ' Formata never receives Nothing here; otherwise the value goes through the True
            ' variant.
            If String.IsNullOrEmpty(Produto.Cest) Then
                linha &= modiDJPDV.Formata("", 7, False)
            Else
                linha &= modiDJPDV.Formata(Produto.Cest, 7, True)
            End If
            linha &= modiDJPDV.Formata(Produto.ControlaEstoque, 1, False)
            linha &= modiDJPDV.Formata("", 9, False)
            linha &= modiDJPDV.Formata("", 1, False)
            linha &= modiDJPDV.Formata("0", 5, True)

            modiDJPDV.ImprimeLinha(linha)
        Next

        Finally
            FileClose(modiDJPDV.ff)
        End Try

        ' File.Move throws when the target exists, so the old PRODUTO.txt is deleted first; if the
        ' loop throws, this block is skipped and the previous file remains.
        If System.IO.File.Exists(conf.DiretorioGravacaoDJPDV & "PRODUTO.txt") Then
            System.IO.File.Delete(conf.DiretorioGravacaoDJPDV & "PRODUTO.txt")
        End If
        System.IO.File.Move(arq, conf.DiretorioGravacaoDJPDV & "PRODUTO.txt")


    End Sub

    Public Class cProdutos

        Public Codigo As Integer
        Public CodigoBarras As String
        Public DescricaoProduto As String
        Public UnidadeVenda As String
        Public PrecoVenda As Decimal
        Public SituacaoTributaria As String
        Public ICMS As Decimal
        Public FlagAtivo As Boolean
        Public NCM As String
        Public QuantidadeEstoque As Decimal
        Public Cest As String
        Public ControlaEstoque As String

    End Class

End Class

''' <summary>
''' Writes a header-less stock file through MOD_Syngenta. The first item opens the file at its
''' Arquivo path, and every item, the first included, becomes one four-field line of CodProdutos,
''' CNPJEmpresa, DataEstoque and EstoqueAtual. Values are handed over as given, with no date or
''' number conversion in Gerar.
''' </summary>
Public Class clsSyngentaEstoque

    Public Estoque As New iEstoque
    Private modiSyn As New MOD_Syngenta
    Private ff As Integer
    Private Linha As String

    Public Function Gerar() As String

        Dim Pri As Boolean = True

        Try
        For Each Item As clsSyngentaEstoque.cItens In Estoque.Itens

            ' The file is opened only when the first item is reached, so an empty Estoque.Itens
            ' opens no file.
            If Pri Then
                ff = FreeFile()
                Dim NomeArquivo As String = (Item.Arquivo)
                FileOpen(ff, NomeArquivo, OpenMode.Output)
                modiSyn.ff = ff

                Pri = False
            End If

            ' CodProdutos gets 50 as its second argument and CNPJEmpresa gets 20. Only this first
            ' field passes True as the fourth argument.
            Linha = modiSyn.Formata(Item.CodProdutos, 50, False, True)          'CodProdutos
            Linha &= modiSyn.Formata(Item.CNPJEmpresa, 20, False, False)        'CNPJEmpresa
            Linha &= modiSyn.Formata(Item.DataEstoque, 254, False, False)       'DataEstoque
            Linha &= modiSyn.Formata(Item.EstoqueAtual, 254, False, False)      'EstoqueAtual

            modiSyn.ImprimeLinha(Linha)

        Next

        Finally
            FileClose(ff)
        End Try

        Gerar = ""

    End Function

    Public Class iEstoque
        Public Itens As New ArrayList
        Public Sub ADD(cItens As cItens)
            Itens.Add(cItens)
        End Sub
    End Class

    Public Class cItens
        Public Arquivo As String
        Public CodProdutos As String
        Public CNPJEmpresa As String
        Public DataEstoque As String
        Public EstoqueAtual As String
    End Class

End Class

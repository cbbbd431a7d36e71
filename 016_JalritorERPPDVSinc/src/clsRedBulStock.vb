''' <summary>
''' Writes a tab-separated stock file. Gerar takes the file path from the first queued item, writes
''' an eight-column header, then writes one row for every item, the first included, and closes the
''' file in Finally. Callers fill Stock through ADD, and Gerar always returns an empty string.
''' </summary>
Public Class clsRedBulStock

    Public Stock As New iStock
    Private modiRed As New MOD_RedBul
    Private ff As Integer
    Private Linha As String

    Public Function Gerar() As String

        ' Throws when Stock holds no items. OpenMode.Output replaces any existing file at this
        ' path.
        Dim x As cItens = Stock.Itens.Item(0)
        ff = FreeFile()
        Dim NomeArquivo As String = (x.Arquivo)

        FileOpen(ff, NomeArquivo, OpenMode.Output)
        Try

        modiRed.ff = ff

        Linha = modiRed.Formata("DP ID", 254)                    'DP ID
        Linha &= modiRed.Formata("Document Type", 254)           'Document Type
        Linha &= modiRed.Formata("Stock date", 254)              'Stock date
        Linha &= modiRed.Formata("External product ID", 254)     'External product ID
        Linha &= modiRed.Formata("Ext. Text", 254)               'Ext. Text
        Linha &= modiRed.Formata("Quantity", 254)                'Quantity
        Linha &= modiRed.Formata("Unit", 254)                    'Unit
        Linha &= modiRed.Formata("Warehouse ID", 254)            'Warehouse ID

        modiRed.ImprimeLinha(Linha)

        For Each x In Stock.Itens

            ' Each data row writes seven fields, so the Warehouse ID header column stays empty in
            ' data rows.
            Linha = modiRed.Formata("11219022", 10, True)       'DP ID
            Linha &= modiRed.Formata("3", 254)                  'Document Type
            ' CDate and CInt parse with the current culture and throw on bad text. CInt rounds
            ' halves to even, so "7.5" becomes 8.
            Linha &= modiRed.Formata(Format(CDate(x.DataEstoque), "dd.MM.yyyy"), 254)                'Stock date
            Linha &= modiRed.Formata(x.CodProdutos, 40, True)   'External product ID
            Linha &= modiRed.Formata(x.DescricaoProduto, 40)     'Ext Text
            Linha &= modiRed.Formata(CInt(x.QtdEstoque), 254)   'Quantity
            Linha &= modiRed.Formata("LT", 254)                  'Unit

            modiRed.ImprimeLinha(Linha)

        Next

        Finally
            FileClose(ff)
        End Try

        Gerar = ""

    End Function

    Public Class iStock
        Public Itens As New ArrayList
        Public Sub ADD(cItens As cItens)
            Itens.Add(cItens)
        End Sub
    End Class

    Public Class cItens
        Public Arquivo As String

        Public DPID As String
        Public DataEstoque As String
        Public CodProdutos As String
        Public DescricaoProduto As String
        Public QtdEstoque As String

    End Class

End Class

''' <summary>
''' Writes a tab-separated conversion file through a shared MOD_RedBul. Gerar opens the path taken
''' from the first queued item, writes a header row and then one row per item, and closes the file
''' in Finally. Callers fill Conv through ADD before calling Gerar, which always returns an empty
''' string.
''' </summary>
Public Class clsRedBulConversion

    Public Conv As New iConv
    Private modiRed As New MOD_RedBul
    Private ff As Integer
    Private Linha As String

    Public Function Gerar() As String

        ' Itens.Item(0) throws when nothing was added. Only this first item's Arquivo names the
        ' output, and OpenMode.Output replaces any existing file at that path.
        Dim Item As cItens = Conv.Itens.Item(0)

        ff = FreeFile()
        Dim NomeArquivo As String = Item.Arquivo

        FileOpen(ff, NomeArquivo, OpenMode.Output)
        Try

        ' ImprimeLinha writes to this number, so it must be set before the first line.
        modiRed.ff = ff

        Linha = modiRed.Formata("DP ID", 254)                'DP ID
        Linha &= modiRed.Formata("Document Type", 254)       'Document Type
        Linha &= modiRed.Formata("Conv. Map.Typ", 254)       'Conv. Map.Typ
        Linha &= modiRed.Formata("Ext.Value", 254)           'Ext.Value
        Linha &= modiRed.Formata("Ext. Text", 254)           'Ext. Text
        Linha &= modiRed.Formata("Int. Value", 254)          'Int. Value
        Linha &= modiRed.Formata("Int. Text", 254)           'Int. Text

        modiRed.ImprimeLinha(Linha)

        For Each Item In Conv.Itens

            ' The fixed ID goes through SomenteNumeros and is cut to 10 characters. Each row ends
            ' with the tab that Formata appends after its last field.
            Linha = modiRed.Formata("11219022", 10, True)       'DP ID
            Linha &= modiRed.Formata("4", 254)                  'Document Type
            Linha &= modiRed.Formata(Item.Tipo, 254)            'Conv. Map.Typ
            Linha &= modiRed.Formata(Item.Cod, 254)             'Ext.Value
            ' Descriptions longer than 40 characters are cut.
            Linha &= modiRed.Formata(Item.Descricao, 40)        'Ext. Text
            Linha &= modiRed.Formata(Item.CodRedBul, 254)       'Int. Value
            Linha &= modiRed.Formata(Item.DescricaoRedBul, 254) 'Int. Text

            modiRed.ImprimeLinha(Linha)

        Next

        Finally
            FileClose(ff)
        End Try

        Gerar = ""

    End Function

    Public Class iConv
        Public Itens As New ArrayList
        Public Sub ADD(cItens As cItens)
            Itens.Add(cItens)
        End Sub
    End Class

    Public Class cItens
        Public Arquivo As String

        Public DPID As String
        Public Tipo As String
        Public Cod As String
        Public Descricao As String
        Public CodRedBul As String
        Public DescricaoRedBul As String
    End Class

End Class

''' <summary>
''' Writes a tab-separated invoice file for the queued note items. Gerar names the file from the
''' first item, writes a 25-column header, and then writes one row for each remaining item. Dates,
''' quantities and amounts are converted from text on the way. Every field goes through
''' MOD_RedBul.Formata, and Finally closes the file even if a conversion throws.
''' </summary>
Public Class clsRedBulInvoice

    Public ItensNota As New iItensNota
    Private modiRed As New MOD_RedBul
    Private ff As Integer
    Private Linha As String

    Public Function Gerar() As String

        ' Throws when ItensNota is empty. The first item supplies the file name.
        Dim x As cItensNota = ItensNota.Itens.Item(0)
        ff = FreeFile()
        Dim NomeArquivo As String = (x.Arquivo)

        FileOpen(ff, NomeArquivo, OpenMode.Output)
        Try

        modiRed.ff = ff

        Linha = modiRed.Formata("DP ID", 254)                'DP ID
        Linha &= modiRed.Formata("Ext Customer ID", 254)     'Ext Customer ID
        Linha &= modiRed.Formata("Customer Name", 254)       'Customer Name
        Linha &= modiRed.Formata("Cust Name 2", 254)         'Cust Name 2
        Linha &= modiRed.Formata("Street", 254)              'Street
        Linha &= modiRed.Formata("City", 254)                'City
        Linha &= modiRed.Formata("Postal code", 254)         'Postal code
        Linha &= modiRed.Formata("Type", 254)                'Type
        Linha &= modiRed.Formata("Invoice No", 254)          'Invoice No
        Linha &= modiRed.Formata("Product ID", 254)          'Product ID
        Linha &= modiRed.Formata("Unit", 254)                'Unit
        Linha &= modiRed.Formata("Invoice Date", 254)        'Invoice Date
        Linha &= modiRed.Formata("Free Goods", 254)          'Free Goods
        Linha &= modiRed.Formata("Sold Goods", 254)          'Sold Goods
        Linha &= modiRed.Formata("Gross Value", 254)         'Gross Value
        Linha &= modiRed.Formata("Discount", 254)            'Discount
        Linha &= modiRed.Formata("License No", 254)          'License No
        Linha &= modiRed.Formata("Local KA", 254)            'Local KA
        Linha &= modiRed.Formata("DP Sales Rep", 254)        'DP Sales Rep
        Linha &= modiRed.Formata("DP Sales Rep Territory", 254)  'DP Sales Rep Territory
        Linha &= modiRed.Formata("DP Territory", 254)        'DP Territory
        Linha &= modiRed.Formata("Tel. No", 254)             'Tel. No
        Linha &= modiRed.Formata("Email", 254)               'Email
        Linha &= modiRed.Formata("Warehouse ID", 254)        'Warehouse ID
        Linha &= modiRed.Formata("Warehouse Name", 254)      'Warehouse Name

        modiRed.ImprimeLinha(Linha)

        ' Pri makes the loop skip the first item, so that item only carries the file name and is
        ' never written as a data row. With a single item, the file holds just the header.
        Dim Pri As Boolean = True

        For Each x In ItensNota.Itens
            If Not Pri Then
                Linha = modiRed.Formata("11219022", 10, True)       'DP ID
                ' The customer code, postal code, type, invoice number and product number pass
                ' through SomenteNumeros before being cut to their widths.
                Linha &= modiRed.Formata(x.CodClientes, 60, True)   'Ext Customer ID
                Linha &= modiRed.Formata(x.RazaoSocial, 40)         'Customer Name
                Linha &= modiRed.Formata(x.NomeFantasia, 40)        'Cust Name 2
                Linha &= modiRed.Formata(x.Endereco, 60)            'Street
                Linha &= modiRed.Formata(x.Cidade, 40)              'City
                Linha &= modiRed.Formata(x.CEP, 40, True)           'Postal code
                Linha &= modiRed.Formata(x.CodAtividade, 40, True)  'Type
                Linha &= modiRed.Formata(x.NumeroNF, 20, True)      'Invoice No
                Linha &= modiRed.Formata(x.CodProdutos, 40, True)   'Product ID
                Linha &= modiRed.Formata("LT", 254)                 'Unit
                ' CDate parses the text with the current culture and throws InvalidCastException
                ' on text that is not a date, which aborts the file. The date is written as
                ' day.month.four-digit year, separated by dots.
                Linha &= modiRed.Formata(Format(CDate(x.DataNF), "dd.MM.yyyy"), 254)           'Invoice Date
                ' CInt rounds halves to even, so "2.5" becomes 2 and "3.5" becomes 4, with the
                ' decimal separator taken from the current culture. The Integer is then turned
                ' back into text for Formata.
                Linha &= modiRed.Formata(CInt(x.QtdBonificacao), 254)               'Free Goods
                Linha &= modiRed.Formata(CInt(x.QtdVendida), 254)                    'Sold Goods
                ' "#0.##" keeps at least one integer digit and at most two decimals, with no
                ' trailing zeros: 12.50 prints as 12.5, 0.456 as 0.46 and 10 as 10.
                Linha &= modiRed.Formata(Format(CDec(x.VlrTotalProduto), "#0.##"), 254)        'Gross Value
                Linha &= modiRed.Formata(Format(CDec(x.VlrTotalDesconto), "#0.##"), 254)       'Discount
                Linha &= modiRed.Formata(x.CNPJ, 14, True)          'License No
                ' An empty value still emits its tab, which keeps the later columns in place.
                Linha &= modiRed.Formata("", 254)                   'Local KA
                ' Data rows end here, at the DP Sales Rep column, so the six later header columns
                ' get no values in data rows.
                Linha &= modiRed.Formata(x.CodVendedor, 60, True)   'Cod Rep

                modiRed.ImprimeLinha(Linha)
            End If
            Pri = False
        Next

        Finally
            FileClose(ff)
        End Try

        Gerar = ""

    End Function

    Public Class iItensNota
        Public Itens As New ArrayList
        Public Sub ADD(cItensNota As cItensNota)
            Itens.Add(cItensNota)
        End Sub
    End Class

    Public Class cItensNota
        Public Arquivo As String

        'Item
        Public DPID As String
        Public CodClientes As String
        Public RazaoSocial As String
        Public NomeFantasia As String
        Public Endereco As String
        Public Cidade As String
        Public CEP As String
        Public CodAtividade As String
        Public NumeroNF As String
        Public CodProdutos As String
        Public DataNF As String
        Public QtdBonificacao As String
        Public QtdVendida As String
        Public VlrTotalProduto As String
        Public VlrTotalDesconto As String
        Public CNPJ As String
        Public CodVendedor As String
    End Class

End Class

''' <summary>
''' Writes a header-less purchase file through MOD_Syngenta. Gerar opens the file on the first item,
''' using only that item's Arquivo, and then writes every item, the first included, as one 18-field
''' line. The column order is fixed in Gerar, with the caller-supplied CampoFixo values placed
''' around NumeroNota, CodProdutos and CNPJEmpresa.
''' </summary>
Public Class clsSyngentaCompras

    ''' <summary>
    ''' Public so that callers can fill it through ADD before calling Gerar. The list is never
    ''' cleared here, so a second call to Gerar writes all earlier items again.
    ''' </summary>
    Public Compra As New iCompra
    Private modiSyn As New MOD_Syngenta
    Private ff As Integer
    Private Linha As String

    Public Function Gerar() As String

        ' Pri triggers the open on the first pass only. If Compra.Itens is empty, the loop never
        ' runs and no file is opened.
        Dim Pri As Boolean = True

        Try
        ' Each ArrayList element is cast to cItens, and an element of any other type throws
        ' InvalidCastException. FileOpen sits inside Try, so Finally still runs FileClose.
        For Each Item As clsSyngentaCompras.cItens In Compra.Itens

            If Pri Then
                ff = FreeFile()
                Dim NomeArquivo As String = (Item.Arquivo)
                FileOpen(ff, NomeArquivo, OpenMode.Output)
                modiSyn.ff = ff

                Pri = False
            End If

            ' Only the first field of each line passes True as the fourth Formata argument, and
            ' every field gets 254 as its second argument.
            Linha = modiSyn.Formata(Item.CampoFixo1, 254, False, True)                  'CampoFixo1
            Linha &= modiSyn.Formata(Item.NumeroNota, 254, False, False)           'NumeroNota
            Linha &= modiSyn.Formata(Item.CampoFixo2, 254, False, False)           'CampoFixo2
            Linha &= modiSyn.Formata(Item.CampoFixo3, 254, False, False)           'CampoFixo3
            Linha &= modiSyn.Formata(Item.CampoFixo4, 254, False, False)           'CampoFixo4
            Linha &= modiSyn.Formata(Item.CampoFixo5, 254, False, False)           'CampoFixo5
            Linha &= modiSyn.Formata(Item.CodProdutos, 254, False, False)           'CodProdutos
            Linha &= modiSyn.Formata(Item.CNPJEmpresa, 254, False, False)           'CNPJEmpresa
            Linha &= modiSyn.Formata(Item.CampoFixo6, 254, False, False)           'CampoFixo6
            Linha &= modiSyn.Formata(Item.CampoFixo7, 254, False, False)           'CampoFixo7
            Linha &= modiSyn.Formata(Item.CampoFixo8, 254, False, False)           'CampoFixo8
            Linha &= modiSyn.Formata(Item.CampoFixo9, 254, False, False)           'CampoFixo9
            Linha &= modiSyn.Formata(Item.CampoFixo10, 254, False, False)           'CampoFixo10
            Linha &= modiSyn.Formata(Item.CampoFixo11, 254, False, False)           'CampoFixo11
            Linha &= modiSyn.Formata(Item.CampoFixo12, 254, False, False)           'CampoFixo12
            Linha &= modiSyn.Formata(Item.CampoFixo13, 254, False, False)           'CampoFixo13
            Linha &= modiSyn.Formata(Item.CampoFixo14, 254, False, False)           'CampoFixo14
            Linha &= modiSyn.Formata(Item.CampoFixo15, 254, False, False)           'CampoFixo15

            modiSyn.ImprimeLinha(Linha)

        Next

        Finally
            FileClose(ff)
        End Try

        Gerar = ""

    End Function

    Public Class iCompra
        Public Itens As New ArrayList
        ''' <summary>
        ''' ADD only appends, and Gerar writes the items in the order they were added.
        ''' </summary>
        Public Sub ADD(cItens As cItens)
            Itens.Add(cItens)
        End Sub
    End Class

    Public Class cItens
        Public Arquivo As String
        Public CampoFixo1 As String
        Public NumeroNota As String
        Public CampoFixo2 As String
        Public CampoFixo3 As String
        Public CampoFixo4 As String
        Public CampoFixo5 As String
        Public CodProdutos As String
        Public CNPJEmpresa As String
        Public CampoFixo6 As String
        Public CampoFixo7 As String
        Public CampoFixo8 As String
        Public CampoFixo9 As String
        Public CampoFixo10 As String
        Public CampoFixo11 As String
        Public CampoFixo12 As String
        Public CampoFixo13 As String
        Public CampoFixo14 As String
        Public CampoFixo15 As String


    End Class

End Class

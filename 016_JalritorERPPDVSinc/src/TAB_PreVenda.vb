''' <summary>
''' A pre-sale read from an import file ("P" line), sent to the ERP with WS_AlvoLin.GravaPreVenda.
''' Chave ties it to its items.
''' </summary>
Public Class TAB_PreVenda
    Public Property Chave As Integer
    Public Property CodEmpresas As Integer
    Public Property CodClientes As Integer
    Public Property DescricaoClientes As String
    Public Property CPF_CNPJClientes As String
    Public Property NumeroControle As String
    Public Property Status As String
End Class

''' <summary>
''' An item of an imported pre-sale ("I" line).
''' </summary>
Public Class TAB_PreVendaItens
    Public Property Chave As Integer
    Public Property CodProduto As Integer
    Public Property DescricaoProduto As String
    Public Property CodTabelaPreco As Integer
    Public Property Quantidade As Decimal
    Public Property ValorUnitario As Decimal
    Public Property ObservacoesNF As String
End Class

''' <summary>
''' A till sale read from a DJPDV .djm file (DOC line), before it is sent to the ERP with
''' WS_AlvoLin.GravaSinvVenda. Chave ties the sale to its items and payments.
''' </summary>
Public Class TAB_SincVendas
    Public Property Chave As Integer
    Public Property CodEmpresa As Integer
    Public Property CodClientes As Integer
    Public Property CodFuncionarios As Integer
    Public Property CodNaturezaOperacao As Integer
    Public Property CodPreVenda As Integer
    Public Property CodTerminal As Integer
    Public Property DataEmissao As String
    Public Property NumeroNota As String
    Public Property Serie As String
    Public Property Modelo As String
    Public Property Especie As String
    Public Property MensagemNota As String
    Public Property ValorTotalProduto As Decimal
    Public Property ValorDescontos As Decimal
    Public Property ValorAcrescimos As Decimal
    Public Property ValorTotalNota As Decimal
End Class

''' <summary>
''' An item of a till sale (DIT line).
''' </summary>
Public Class TAB_SincVendasItens
    Public Property Chave As Integer
    Public Property CodProdutos As Integer
    Public Property Quantidade As Decimal
    Public Property Unitario As Decimal
    Public Property Total As Decimal
    Public Property ST As String
    Public Property CSOSN As String
    Public Property CFOP As String
    Public Property PercentualAliquotaICM As Decimal
    Public Property ValorBase As Decimal
    Public Property ValorICM As Decimal
    Public Property ValorIsentoICM As Decimal
    Public Property ValorDescontoUnitario As Decimal
End Class

''' <summary>
''' A payment of a till sale (DPG, DPT, DPA and TPA lines). The card fields stay Nothing for
''' payments that are not by card.
''' </summary>
Public Class TAB_SincVendasFormasPagamento
    Public Property Chave As Integer
    Public Property CodFormaPagamento As Integer
    Public Property CodBancos As Integer
    Public Property Data As String
    Public Property Valor As Decimal
    Public Property IDCartao As String
    Public Property TipoCartao As String
    Public Property ParcelaCartao As Integer?
    Public Property TotalParcelasCartao As Integer?
    Public Property CodBandeiraCartao As Integer
End Class

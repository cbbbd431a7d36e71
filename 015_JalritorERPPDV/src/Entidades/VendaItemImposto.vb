' Per-item input for tax calculation: product, batch, net quantity, unit price, unit discount and
' surcharge, plus promotion-rule discounts. Properties without an access modifier are Public in
' VB.
Namespace Entidades
Public Class VendaItemImposto

#Region "Properties"

    Property CodChave As Integer
    Property CodEmpresas As Integer
    Property CodProdutos As Integer
    Property Servico As Boolean
    Property Lote As String
    Property QuantidadeLiquida As Decimal

    Property ValorUnitario As Decimal
    Property ValorDescontoUnitario As Decimal
    Property PercentualDesconto As Decimal
    Property ValorAcrescimoUnitario As Decimal


    Property PercentualDescontoRegraPromocao As Decimal
    Property ValorDescontoUnitarioRegraPromocao As Decimal

#End Region

End Class
End Namespace

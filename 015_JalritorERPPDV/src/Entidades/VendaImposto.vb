' Sale-level input for tax calculation: company, customer, operation nature, global discount,
' surcharge, freight and the item list.
Namespace Entidades
Public Class VendaImposto

    Property CodEmpresas As Integer
    Property CodClientes As Integer
    Property CodClientesInscricoes As Integer

    Property CodNaturezaOperacao As Integer

    Property ValorDescontoGlobal As Decimal
    Property ValorAcrescimoGlobal As Decimal
    Property ValorFreteGlobal As Decimal

    Public Property ItensVenda As List(Of VendaItemImposto)

End Class
End Namespace

' Batch entry of a sale item, held in ItemVenda.Lotes, with quantity and dates.
Namespace Entidades
Public Class ItemVendaLotes

#Region "Properties"

        Public Property Lote As String
        Public Property Quantidade As Decimal
        Public Property DataFabricacao As Date
        Public Property DataValidade As Date

#End Region

End Class
End Namespace

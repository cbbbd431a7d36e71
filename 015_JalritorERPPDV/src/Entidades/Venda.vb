' Header of a sale: identifiers, customer and staff codes, operation nature, notes, global
' discount, surcharge and freight, consumer identification and payment condition. It is saved
' alone in Venda.xml; items and parcels go to their own files.
Namespace Entidades
Public Class Venda

#Region "Properties"

        Public Property Cod As Integer
        Public Property NumeroCupom As String
        Public Property NumeroControle As String
        Public Property Origem As String
        Public Property CodClientes As Integer
        Public Property CodFuncionarios As Integer
        Public Property CodFuncionariosAuxiliar As Integer
        Public Property CodNaturezaOperacao As Integer
        Public Property Observacao As String
        Public Property DescontoValor As Decimal
        Public Property DescontoPercentual As Decimal
        Public Property AcrescimoValor As Decimal
        Public Property DescricaoConsumidorFinal As String
        Public Property CPFCNPJConsumidorFinal As String
        ''' <summary>
        ''' Unlike the other money fields of the header, this one is a String.
        ''' </summary>
        Public Property ValorDescontoPromocoes As String
        Public Property VendaReservada As Boolean
        Public Property ValorFrete As Decimal
        Public Property CodCondicoesPagamento As Integer

#End Region

End Class
End Namespace

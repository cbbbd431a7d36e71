' Property bags for a sale receipt, with no logic of their own: the receipt header, its
' instalment-booklet lines, instalment slips, payment-method lines and product lines. Almost every
' value is a String, so numbers, dates and documents must be formatted before they are assigned.
Namespace Impressao.Impressoras.ModelView
Public Class MV_ComprovanteVenda
    Public Property DescricaoEmpresa As String
    Public Property CarneMensagem As String
    Public Property Cliente As String
    Public Property CPFCNPJCliente As String
    Public Property Vendedor As String
    Public Property NumeroCupom As String
    Public Property Desconto As String
    Public Property Frete As String
    Public Property Acrescimo As String
    Public Property SubTotal As String
    Public Property QtdItens As String
    Public Property TotalCupon As String
    Public Property Observacoes As String
    Public Property Natureza As String
    Public Property EnderecoCliente As String

End Class

Public Class MV_ComprovanteVendaCarne
    Public Property NumeroNFCe As String
    Public Property Cliente As String
    Public Property CPFCNPJCliente As String
    Public Property Vencimento As String
    Public Property Valor As String
End Class
Public Class MV_ComprovanteVendaParcelamentos
    Public Property NumeroNFCe As String
    Public Property Cliente As String
    Public Property Vencimento As String
    Public Property Valor As String
    Public Property Empresa As String
    Public Property EnderecoCliente As String
    Public Property CPFCNPJCliente As String
    Public Property Mensagem As String
End Class

Public Class MV_ComprovanteVendaFormaPag
    Public Property Forma As String
    Public Property Valor As String
End Class

''' <summary>
''' One product line of the receipt; Descricao and DescricaoLinhaInteira are separate fields, so a
''' layout can pick either one.
''' </summary>
Public Class MV_ComprovanteVendaProdutos
    Public Property Codigo As String
    Public Property Descricao As String
    Public Property DescricaoLinhaInteira As String
    Public Property Quantidade As String
    Public Property Unidade As String
    Public Property ValorUnitario As String
    Public Property ValorTotal As String
    Public Property ObservacoesNF As String
    ''' <summary>
    ''' ValorDesconto and CodRegrasPromocoes are the only typed fields here; they stay numeric so
    ''' they can be compared or added.
    ''' </summary>
    Public Property ValorDesconto As Decimal
    Public Property CodRegrasPromocoes As Integer
    Public Property Grade As String
End Class

End Namespace

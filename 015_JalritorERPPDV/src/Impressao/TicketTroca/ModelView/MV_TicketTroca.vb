' Data rows for the exchange ticket. TicketTroca fills one MV_TicketTroca as the header and one
' MV_TicketTrocaItem for each pre-sale item in the subreport.
Namespace Impressao.TicketTroca.ModelView
Public Class MV_TicketTrocaItem
    Public Property CodProduto As Integer
    Public Property Produto As String
    Public Property UnidadeVenda As String
    Public Property Quantidade As Decimal
End Class

Public Class MV_TicketTroca

    Public Property Emp_Cod As Integer
    Public Property Emp_RazaoSocial As String
    Public Property Emp_Endereco As String
    Public Property Emp_Cep As String
    Public Property Emp_IE As String
    Public Property Emp_CPFCNPJ As String
    Public Property Nota_Numero As Integer
    Public Property Nota_DataEmissao As Date
    ''' <summary>
    ''' Holds the already formatted date text, while Nota_DataEmissao keeps the raw date.
    ''' </summary>
    Public Property Nota_DataEmissaoFormatada As String
    ''' <summary>
    ''' JPEG bytes of the configured logo, or Nothing when the logo file does not exist.
    ''' </summary>
    Public Property Image As Byte()

End Class
End Namespace

' Declares property-only classes with no logic of their own that carry the data for one printed
' closing report. MV_Fechamento holds the single header, and each other class describes one kind
' of row. Several row classes have identical members but remain distinct types, so whatever fills
' them must build each list separately.
Namespace Impressao.Caixa.Fechamento.ModelView
    Public Class MV_Fechamento
        ''' <summary>
        ''' Raw image bytes; this is Nothing until assigned, so anything reading it must handle a
        ''' missing image.
        ''' </summary>
        Public Property Logo As Byte()
        Public Property Usuario As String
        ''' <summary>
        ''' The dates are kept as strings, so whoever fills them decides the format and the report
        ''' shows them as given.
        ''' </summary>
        Public Property DataAbertura As String
        Public Property DataFechamento As String
        Public Property Banco As String
        ''' <summary>
        ''' Plain flag; it starts as False when not set.
        ''' </summary>
        Public Property MostrarConferenciaCaixa As Boolean
        Public Property StatusCaixa As String
    End Class

    ''' <summary>
    ''' This class, MV_VendaAPrazo, MV_VendaBoleto and MV_ValePresente have the same five members,
    ''' yet a list of one cannot be assigned to another without copying.
    ''' </summary>
    Public Class MV_CreditoAdiantamento
        Public Property Documento As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        Public Property FormaPagamentoData As Date
        Public Property Valor As Decimal
    End Class
    Public Class MV_VendaAPrazo
        Public Property Documento As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        Public Property FormaPagamentoData As Date
        Public Property Valor As Decimal
    End Class
    Public Class MV_VendaBoleto
        Public Property Documento As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        Public Property FormaPagamentoData As Date
        Public Property Valor As Decimal
    End Class
    Public Class MV_VendaCheque
        Public Property Documento As String
        ''' <summary>
        ''' A string rather than a number, so leading zeros and non-digit characters are kept.
        ''' </summary>
        Public Property ChequeNumero As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        Public Property FormaPagamentoData As Date
        Public Property Valor As Decimal
    End Class
    Public Class MV_VendaCartao
        Public Property Documento As String
        Public Property CodBandeiraCartao As Integer
        Public Property BandeiraCartao As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        Public Property FormaPagamentoData As Date
        Public Property Valor As Decimal
        ''' <summary>
        ''' Integer code whose values are not defined here.
        ''' </summary>
        Public Property TipoCartao As Integer
    End Class
    Public Class MV_ValePresente
        Public Property Documento As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        Public Property FormaPagamentoData As Date
        Public Property Valor As Decimal
    End Class
    Public Class MV_VendaDinheiro
        Public Property Documento As String
        Public Property CodBancos As Integer
        Public Property Banco As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        ''' <summary>
        ''' This class uses DataEmissao where most row classes use FormaPagamentoData.
        ''' </summary>
        Public Property DataEmissao As Date
        Public Property Valor As Decimal
    End Class

    ''' <summary>
    ''' Same shape as MV_Suprimento but a separate type.
    ''' </summary>
    Public Class MV_Sangria
        Public Property TipoLancamento As String
        Public Property DescricaoTipoLancamento As String
        Public Property Observacao As String
        Public Property Valor As Decimal
    End Class
    Public Class MV_VendaCancelada
        Public Property CodBancos As Integer
        Public Property Banco As String
        Public Property CodClientes As Integer
        Public Property Cliente As String
        Public Property DataEmissao As Date
        Public Property Documento As String
        Public Property Valor As Decimal
    End Class
    Public Class MV_Suprimento
        Public Property TipoLancamento As String
        Public Property DescricaoTipoLancamento As String
        Public Property Observacao As String
        Public Property Valor As Decimal
    End Class
    Public Class MV_Saldo
        Public Property Descricao As String
        Public Property Valor As Decimal
        ''' <summary>
        ''' Per-row flag; a row left unset has False and Valor 0.
        ''' </summary>
        Public Property Negrito As Boolean
    End Class
    Public Class MV_FormasPagamento

        Public Property FormaPagamento As Integer
        Public Property FormaPagamentoDescricao As String
        Public Property BandeiraCartao As String
        Public Property Valor As Decimal
        ''' <summary>
        ''' A second amount kept beside Valor for the same payment form; unset, it reads 0.
        ''' </summary>
        Public Property UsuarioValorCaixaCego As Decimal
    End Class


End Namespace

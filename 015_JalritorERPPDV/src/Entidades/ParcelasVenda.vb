' Holds one payment part of a sale: payment method, bank and card data, TEF, POS and Pix
' transaction identifiers, receipts, change and gift voucher. Serializacao saves lists of it to
' ParcelasVenda.xml and ParcelasVendaTemporario.xml with XmlSerializer, which writes each public
' read-write property by name, so renaming one changes the saved element names.
Imports SAT = Jalritor.SAT
Namespace Entidades
Public Class ParcelasVenda

#Region "Properties"

        Public Property CodBancos As Integer
        Public Property CodFormasPagamento As Integer
        Public Property CodBandeirasCartao As Integer
        Public Property TipoCartao As Integer
        Public Property ParcelaCartao As Integer
        Public Property TotalParcelasCartao As Integer
        Public Property ValorTotalParcelamento As Decimal
        Public Property DescricaoFormaPagamento As String
        Public Property ChequeNumero As String
        Public Property Data As Date
        Public Property Valor As Decimal
        ''' <summary>
        ''' TEF date and time are kept as strings rather than Date, so they go to XML as text
        ''' without date parsing.
        ''' </summary>
        Public Property DataTransacaoTef As String
        Public Property HoraTransacaoTef As String
        Public Property IDTransacaoCartao As String
        Public Property NSUCartao As String
        Public Property DescricaoBandeiraCartao As String
        Public Property TEFConfirmado As Boolean
        Public Property CodigoFinalizacaoTransacaoCartao As String
        Public Property RedeAdquirente As String
        Public Property ComprovanteCartaoCliente As String
        Public Property ComprovanteCartaoEstabelecimento As String
        Public Property CreditoCodFinanceiroTitulos As Integer
        Public Property UtilizaTef As Boolean
        Public Property UtilizaPos As Boolean

        ''' <summary>
        ''' Stored as text although the property below is Integer, so VB converts the value on every
        ''' set and get.
        ''' </summary>
        Private _CodValesPresente As String
        ''' <summary>
        ''' Set writes the integer as text; get converts it back, and a field never set (Nothing)
        ''' reads as 0.
        ''' </summary>
        Public Property CodValesPresente As Integer
            Set(value As Integer)
                _CodValesPresente = value
            End Set
            Get
                Return _CodValesPresente
            End Get
        End Property

        Public Property StatusTransacaoTEF As Integer
        Public Property IDTransacaoPix As String
        Public Property Troco As Decimal
        ''' <summary>
        ''' An enum from the POS integration. XmlSerializer writes its member name, so renaming a
        ''' member breaks files already saved. Empty on a parcel not paid at a POS: the enum has no
        ''' zero member, which XmlSerializer refuses to write.
        ''' </summary>
        Public Property TipoPosTransacao As Integracoes.POS.Entidades.TipoPOS?
        Public Property DataTransacaoPOS As String
        Public Property HoraTransacaoPOS As String
        Public Property TransacaoTEF As Boolean

#End Region

End Class
End Namespace

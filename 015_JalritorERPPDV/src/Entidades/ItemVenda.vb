' Describes one line of a point-of-sale sale: product, grade, quantity, prices, discounts,
' promotion-rule data, batches and tax amounts. It is a plain data holder that Serializacao writes
' to and reads from XML files such as ItensVenda.xml, so each property keeps a public getter and
' setter. ValorTotalLiquido is the one derived value; the others hold exactly what is assigned.
Imports BLL = Jalritor.ERP.PDV.BLL
Imports Comum = Evvavex.Util.Comum
Imports Entidades = Jalritor.ERP.PDV.Entidades
Namespace Entidades
Public Class ItemVenda

#Region "Properties"

        Public Property Origem As String
        Public Property Item As Integer
        Public Property CodProdutos As Integer
        Public Property CodProdutosGrupos As Integer
        Public Property Descricao As String
        Public Property DescricaoProduto As String
        Public Property Marca As String
        Public Property CodProdutosGradeTipo As Integer
        Public Property Grade As String
        Public Property Unidade As String
        Public Property Quantidade As Decimal
        Public Property ValorUnitario As Decimal
        Public Property ValorTotal As Decimal
        Private _ValorTotalLiquido As Decimal
        ''' <summary>
        ''' On read, unit price times quantity, minus ValorDesconto, minus
        ''' ValorTotalDescontoRegraPromocao, goes through DecimalABNT and then FormataValor.
        ''' Example: 10.00 x 3 - 2.00 - 1.50 = 26.50 before formatting. AcrescimoValor is not part
        ''' of the sum. The setter fills _ValorTotalLiquido, which the getter does not use, so after
        ''' loading from XML the value is recomputed from the other fields.
        ''' </summary>
        Public Property ValorTotalLiquido As Decimal
            Get
                ' FormataValor is reached through a fresh MOD_PDV instance created on every read
                ' of the property.
                Dim PDV As New MOD_PDV
                Return PDV.FormataValor(Evvavex.Util.ConversorHelper.DecimalABNT(((_ValorUnitario * _Quantidade) - _ValorDesconto) - _ValorTotalDescontoRegraPromocao), False)
            End Get
            Set(value As Decimal)
                _ValorTotalLiquido = value
            End Set
        End Property
        Public Property AcrescimoValor As Decimal

        Public Property ObservacoesNF As String

        Public Property ControlarLote As Integer
        ''' <summary>
        ''' Starts as an empty list, so batches can be added without a Nothing check unless a caller
        ''' assigns Nothing.
        ''' </summary>
        Public Property Lotes As List(Of ItemVendaLotes) = New List(Of ItemVendaLotes)
        Public Property PercentualDesconto As Decimal
        Public Property ValorDescontoUnitario As Decimal

        Public Property PrecoMinimoLiberado As Boolean

        Public Property PostosTanquesBombasBicos As String

        Public Property CodProdutosPrecosTipos As Integer
        Public Property ControlarGrade As Integer

        Public Property CodClientesPrecosEspecifico As Integer

        Public Property CodAgendamentoEntregaTipos As Integer

        Public Property ValorIPI As Decimal
        Public Property ValorICMSST As Decimal
        Public Property ValorICMSFCPST As Decimal

        Public Property PrecoTabela As Decimal

        Public Property CodProdutosKitPai As Integer
        Public Property DescricaoProdutosKitPai As String
        Public Property ValorDesconto As Decimal
        Public Property ValorTotalDescontoRegraPromocao As Decimal
        Public Property CodRegrasPromocoes As Integer
        Public Property CodRegrasPromocoesItemSemSaldo As Integer?
        Public Property NaoValidarRegraPromocao As Boolean
        Public Property PercentualDescontoRegraPromocao As Decimal
        Public Property ValorDescontoUnitarioRegraPromocao As Decimal
        Public Property DescricaoRegrasPromocao As String
        Public Property ValorTotalDescontoRegra As Decimal

        Public Property DescontoUnitarioSenhaLiberacao As Decimal
        Public Property DescontoUnitarioRateado As Decimal

#Region "Designer"

        ''' <summary>
        ''' Referente ao campo CodOrdensServicosNewProdutos da tabela OrdensServicosNewProdutos
        ''' </summary>
        Public Property CodOrdensServicosNewProdutos As Integer
        Public Property CodProdutosMarcas As Integer

#End Region

#End Region

End Class
End Namespace

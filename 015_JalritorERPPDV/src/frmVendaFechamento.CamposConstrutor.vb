' Holds the form's shared state: helper module instances, a sale with its item and installment
' lists, and the discount, credit-limit and release values. The constructor builds the designer
' controls, then stores the logged-in employee code and overall percentage discount passed in by
' the caller.
Partial Public Class frmVendaFechamento
    Inherits System.Windows.Forms.Form

    Dim modiPDV As New MOD_PDV
    Dim modiDB As New MOD_DB
    Dim modiNFCe31 As New MOD_NFCe31
    Dim Mensagem As String = String.Empty
    Dim modiPOS As New MOD_IntegracaoPOS

    Dim Venda As New Jalritor.ERP.PDV.Entidades.Venda

    Dim ItensVenda As List(Of Jalritor.ERP.PDV.Entidades.ItemVenda) = New List(Of Jalritor.ERP.PDV.Entidades.ItemVenda)
    Dim ParcelasVenda As List(Of Jalritor.ERP.PDV.Entidades.ParcelasVenda) = New List(Of Jalritor.ERP.PDV.Entidades.ParcelasVenda)
    Dim CodNaturezaOperacaoCliente As Integer = 0
    Dim UsuarioLiberacaoLimiteCredito As String = ""
    Dim UsuarioLiberacaoSaldoDevedor As String = ""
    Public CodFuncionarioLogado As Integer = 0
    Public DescontoGeralPercentual As Decimal = 0.0
    Dim valorTotalDescontoRegrasPromocoes As Decimal = 0.0
    Private CarregarDadosNaturezaAoAlterarItemSelecionado = False
    Dim ValidouPrecoMinimo As Boolean = False
    Dim PercentualDescontoLiberado As Decimal = 0.0
    Dim ValorDescontoLiberado As Decimal = 0.0
    Dim ValorLiberadoLimiteCredito As Decimal = 0.0

    Public Sub New(CodFuncionarioLogado As Integer, DescontoGeralPercentual As Decimal)

        ' Esta chamada é exigida pelo designer.
        InitializeComponent()
        ' Adicione qualquer inicialização após a chamada InitializeComponent().

        Me.CodFuncionarioLogado = CodFuncionarioLogado
        ' Me is required because the parameters share the field names; without it each assignment
        ' would write a parameter to itself and leave both public fields at zero.
        Me.DescontoGeralPercentual = DescontoGeralPercentual
    End Sub


End Class

' Declares the Windows Forms window where a sale is closed, and how it releases its resources. Its
' controls cover the customer lookup, the operation nature, discount and surcharge as amount or
' percent, bank, condition, freight, totals, change, payment buttons, an installment grid, sellers
' and notes. Alongside the controls it keeps two public fields and two private Boolean flags. The
' only logic shown is disposal: it frees the component container, then the base form.
Imports Jalritor.Util
Imports System.Math
Imports System.Drawing.Printing
Imports Jalritor.ERP.NFCe31
Imports Jalritor.Integracoes.PagSeguro
Imports Jalritor.Integracoes.Rede
Imports Jalritor.Util.Forms
Imports Evvavex.Util
Imports Jalritor.ERP.PDV.Entidades
Imports System.Xml.Serialization
Imports System.Data.SQLite
Imports IntegracaoPDVUpWeb
Imports Jalritor.ERP.PDV.Modelo.RegrasPromocoes
Imports Jalritor.PAF
Imports Jalritor.ERP.NFe
Imports Evvavex.Serialization
Imports System.ComponentModel
Imports IntegracaoPOS.RochaAutomacao

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmVendaFechamento
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets a method bind to their events with a Handles clause,
    ''' and assigning a new object to one of these fields moves those bindings to it.
    ''' </summary>
    Friend WithEvents gpbCliente As GroupBox
    Friend WithEvents lblStatusCliente As Label
    Friend WithEvents txtDescricaoClientes As TextBox
    Friend WithEvents txtCodClientes As TextBox
    Friend WithEvents btnProcuraClientes As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents txtCPFCNPJ As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents lblClienteCadastrado As Label
    Friend WithEvents txtNome As TextBox
    Friend WithEvents txtNatureza As TextBox
    Friend WithEvents lblNaturezaOperacao As Label
    Friend WithEvents cmbNatureza As ComboBox
    ''' <summary>
    ''' The discount and surcharge each have an amount box and a percent box, so the same adjustment
    ''' can be entered either way.
    ''' </summary>
    Friend WithEvents txtAcrescimoPercentual As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents txtAcrescimo As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtDescontoPercentual As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtDesconto As TextBox
    Friend WithEvents cmbCodBancos As ComboBox
    Friend WithEvents lblBancos As Label
    Friend WithEvents Label11 As Label
    ''' <summary>
    ''' These labels display figures such as gross total, surcharge, discounts, net value and change
    ''' rather than taking input.
    ''' </summary>
    Friend WithEvents lblValorTotalVenda As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblTotalAcrescimo As Label
    Friend WithEvents lblTotalDescontos As Label
    Friend WithEvents lblValorLiquido As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents lblValorTroco As Label
    Friend WithEvents chkImprimirCarne As CheckBox
    Friend WithEvents txtVendedores As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents cmbVendedores As ComboBox
    Friend WithEvents Label17 As Label
    Friend WithEvents txtObservacoes As TextBox
    Friend WithEvents btnFinalizaVenda As Button
    ''' <summary>
    ''' One button per payment type, together with dgwParcelas, where the installments are listed.
    ''' </summary>
    Friend WithEvents btnFormaPagamentoDinheiro As Button
    Friend WithEvents btnFormaPagamentoAPrazo As Button
    Friend WithEvents btnFormaPagamentoCartao As Button
    Friend WithEvents dgwParcelas As DataGridView
    Friend WithEvents txtNumeroAtendimento As TextBox
    Friend WithEvents lblNumeroAtendimento As Label
    Friend WithEvents pnlDescontoAcrescimo As Panel
    Friend WithEvents picStatusCliente As PictureBox
    Friend WithEvents btnFormaPagamentoCheque As Button
    Friend WithEvents lnkNovoCliente As LinkLabel
    Friend WithEvents lblTotalDescPromocoes As Label
    Friend WithEvents lblDescontoPromocoes As Label
    Friend WithEvents btnFormaPagamentoCreditoAdiantamento As Button
    Friend WithEvents lblValorFreteResumo As Label
    Friend WithEvents lblTotalFrete As Label
    Friend WithEvents pnlTotais As Panel
    Friend WithEvents pnlFormasPagamentos As Panel
    Friend WithEvents pnlFrete As Panel
    ''' <summary>
    ''' The freight panel holds the carrier and freight value boxes, mirrored in the totals by
    ''' lblTotalFrete.
    ''' </summary>
    Friend WithEvents txtTransportador As TextBox
    Friend WithEvents lblTransportador As Label
    Friend WithEvents txtValorFrete As TextBox
    Friend WithEvents lblValorFrete As Label
    Friend WithEvents pnlNumeroAtendimento As Panel
    Friend WithEvents pnlNatureza As Panel
    Friend WithEvents flpFormasPagamento As FlowLayoutPanel
    Friend WithEvents pnlBanco As Panel
    Friend WithEvents pnlIDValePresente As Panel
    Friend WithEvents lblIDValePresente As Label
    Friend WithEvents txtIDValePresente As TextBox
    Friend WithEvents btnFormaPagamentoValePresente As Button
    Friend WithEvents picPosicaoFinanceira As PictureBox
    Friend WithEvents lblTotalImpostos As Label
    Friend WithEvents lblImpostos As Label
    Friend WithEvents chkEnviarEmail As CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents lblFalta As Label
    Friend WithEvents pnlCondicaoPagamento As Panel
    Friend WithEvents lblCondicaoPagamento As Label
    Friend WithEvents cmbCodCondicaoPagamento As ComboBox
    Friend WithEvents chkImprimirTicketTroca As CheckBox
    Friend WithEvents lblVendedorAuxiliar As Label
    Friend WithEvents pnlSolicitarVendedorAuxiliar As Panel
    Friend WithEvents txtVendedorAuxiliar As TextBox
    Friend WithEvents cmbVendedoresAuxiliar As ComboBox
    ''' <summary>
    ''' lblErrosVenda is a label, so it can display error text about the sale to the user.
    ''' </summary>
    Friend WithEvents lblErrosVenda As Label

    ''' <summary>
    ''' Because these are Public, any code holding the form can set them; until then they are False
    ''' and 0.
    ''' </summary>
    Public GerarApenasPreVenda As Boolean
    Public CodPreVenda As Integer

    ''' <summary>
    ''' Private flags start as False, and only code inside this class can change them.
    ''' </summary>
    Private faturarPeloValorBruto As Boolean

    Private naoConcederDescontoGeralItensPromocao As Boolean


    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the base
        ' form still releases its own resources.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched; the Nothing check covers a form whose container was
            ' never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

' Holds per-instance state for the frmVenda form, a Windows Forms Form: references of the MOD_PDV,
' MOD_Sincronizacao and MOD_DB types, two timestamps, scale and option flags, a thread, a sort
' flag and WithEvents controls. Nothing here assigns these fields, so each starts at its type's
' default value.
Imports System.Threading
Imports AtualizacaoDataBase


Imports System.IO.Ports
Imports Jalritor.NFe.Objetos
Imports System.Media
Imports Jalritor.Integracoes.Midway.Json
Imports Jalritor.TEF
Imports Jalritor.PAF
Imports Jalritor.ERP.PDV.MOD_PAF
Imports Evvavex.RegrasPromocoes
Imports Evvavex.RegrasPromocoes.ClassesAuxiliar.RegrasPromocionais

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmVenda
    Inherits System.Windows.Forms.Form

    Private modiPDV As MOD_PDV
    Private modiSinc As MOD_Sincronizacao
    Private modiDB As MOD_DB
    Private Mensagem As String
    ''' <summary>
    ''' Both timestamps hold Date.MinValue until they are first assigned, and any elapsed-time check
    ''' against them must allow for that.
    ''' </summary>
    Private UltimaSincronizacaoRec As Date
    Private UltimaSincronizacaoEnv As Date

    ''' <summary>
    ''' The Boolean flags below start False and PesoBalanca starts at zero until they are set.
    ''' </summary>
    Private LerPesoBalanca As Boolean
    Private PesoBalanca As Decimal
    Private DesabilitarInclusaoAutomatica As Boolean
    Private UsaPaf As Boolean
    Private UsaSatCfe As Boolean

    ''' <summary>
    ''' A class-level Dim is Private by default; trd stays Nothing until a Thread is created and
    ''' assigned to it.
    ''' </summary>
    Dim trd As Thread
    Private _ascending As Boolean

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and
    ''' assigning a different instance to a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents lblPreco As System.Windows.Forms.Label
    Friend WithEvents lblQuantidade As System.Windows.Forms.Label
    Friend WithEvents lblControlarLote As System.Windows.Forms.Label
    Friend WithEvents tsbNFCeConsulta As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblNotificacoes As System.Windows.Forms.Label
    Friend WithEvents tmrExbibeNotificacoes As System.Windows.Forms.Timer
    Friend WithEvents lblContNotificacao As System.Windows.Forms.Label
    Friend WithEvents tmrControleNotificacoes As System.Windows.Forms.Timer
    Friend WithEvents lblControlaLMC As System.Windows.Forms.Label
    Friend WithEvents lblPostosTanquesBombasBicos As System.Windows.Forms.Label
    Friend WithEvents tsbTEF As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblUsuario As Label
    Friend WithEvents lblCodProdutosGrupos As System.Windows.Forms.Label
    Friend WithEvents tsbCuponsPendentes As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblTabelaPreco As System.Windows.Forms.Label
    Friend WithEvents cmbCodProdutosPrecosTipos As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' SerialPort raises DataReceived on a worker thread, not the UI thread, so a handler for it
    ''' must marshal back, for example with Invoke, before it touches labels or other controls.
    ''' </summary>
    Friend WithEvents srpBalanca As System.IO.Ports.SerialPort
    Friend WithEvents lblUsarPesoBalanca As System.Windows.Forms.Label
    Friend WithEvents lblDesabilitarInclusaoAutomatica As System.Windows.Forms.Label
    Friend WithEvents lblListaProdutos As Label
    Friend WithEvents btnMenuFiscal As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPromocoes As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblCliente As Label
    Friend WithEvents picPosicaoFinanceira As PictureBox
    Friend WithEvents picStatusCliente As PictureBox
    Friend WithEvents lblStatusCliente As Label
    Friend WithEvents pnlInformacoesCliente As Panel
    Friend WithEvents lblCodCliente As Label
    Friend WithEvents lblPrecoTabela As Label
    Friend WithEvents lblMarca As Label
    Friend WithEvents lblKitProdutos As Label
    Friend WithEvents lblControlarGrade As Label
    Friend WithEvents lblCodProdutosMarcas As Label

End Class

' Declares the controls of a settings form and four private working fields, and runs no logic of
' its own. The controls fall into groups: serial-port parameters, checkboxes for sale and printing
' behaviour, SAT and TEF options, scale choices, discount percentages for cash and cheque
' payments, and the columns of a data grid. Each control field is declared WithEvents, so event
' handlers can bind to it through Handles clauses. If such a field is reassigned, those bindings
' move to the new control.
Imports Jalritor.Util.UI
Imports Jalritor.Util
Imports Jalritor.Util.Forms
Imports Evvavex.Serialization
Imports Jalritor.SAT
Imports Jalritor.Util.Serialization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguracoes
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The declared order of these fields has no effect on the on-screen layout or tab order. Both
    ''' are set where the controls are built and added to their containers.
    ''' </summary>
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These two checkboxes are the only boolean serial options. Their labels and tooltips are
    ''' declared a few fields further down.
    ''' </summary>
    Friend WithEvents chkCodificacaoASCII As System.Windows.Forms.CheckBox
    Friend WithEvents chkHabilitarDTR As System.Windows.Forms.CheckBox
    Friend WithEvents lblTempoEscrita As System.Windows.Forms.Label
    Friend WithEvents lblTempoLeitura As System.Windows.Forms.Label
    Friend WithEvents lblFluxo As System.Windows.Forms.Label
    ''' <summary>
    ''' Flow control, stop bits, data bits, baud rate and parity are chosen from combo boxes, which
    ''' limits input to listed items when the drop-down style forbids free typing.
    ''' </summary>
    Friend WithEvents cmbFluxo As System.Windows.Forms.ComboBox
    Friend WithEvents lblBitsParada As System.Windows.Forms.Label
    Friend WithEvents cmbBitsParada As System.Windows.Forms.ComboBox
    Friend WithEvents lblBitsDados As System.Windows.Forms.Label
    Friend WithEvents cmbBitsDados As System.Windows.Forms.ComboBox
    Friend WithEvents lblTaxaTransmissao As System.Windows.Forms.Label
    Friend WithEvents cmbTaxaTransmissao As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The read and write timeouts are plain text boxes, so their values arrive as unchecked
    ''' strings and must be parsed before any numeric use.
    ''' </summary>
    Friend WithEvents txtTempoLimiteEscrita As System.Windows.Forms.TextBox
    Friend WithEvents txtTempoLimiteLeitura As System.Windows.Forms.TextBox
    Friend WithEvents lblASCII As System.Windows.Forms.Label
    Friend WithEvents lblDTR As System.Windows.Forms.Label
    Friend WithEvents lblParidade As System.Windows.Forms.Label
    Friend WithEvents cmbParidade As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Each ToolTip is a separate component, so the DTR and ASCII hints can use different delays or
    ''' styles.
    ''' </summary>
    Friend WithEvents tlpDTR As System.Windows.Forms.ToolTip
    Friend WithEvents tlpASCII As System.Windows.Forms.ToolTip
    Friend WithEvents chkLerProdutoCodigoGeradoBalanca As System.Windows.Forms.CheckBox
    Friend WithEvents chkBloquearExclusaoItensVenda As System.Windows.Forms.CheckBox
    Friend WithEvents chkMostrarMarca As System.Windows.Forms.CheckBox
    Friend WithEvents chkImprimirListagemConferencia As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Five text columns and three image columns. The image columns show a picture per row rather
    ''' than editable data.
    ''' </summary>
    Friend WithEvents Cod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CodEmpresas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Serie As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Modelo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Numero As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AtualizaNumero As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Editar As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Excluir As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents chkAgruparProdutosIguais As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbModeloSat As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The activation code and the AC signature are free text boxes. The two AC buttons declared
    ''' near the end act alongside them.
    ''' </summary>
    Friend WithEvents txtAssinaturaAc As System.Windows.Forms.TextBox
    Friend WithEvents txtCodigoAtivacaoSat As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents chkCalcularImpostos As System.Windows.Forms.CheckBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents chkMostrarDescontoPromocaoItem As System.Windows.Forms.CheckBox
    Friend WithEvents lblInformacoesSubAdquirenciaTEF As System.Windows.Forms.Label
    Friend WithEvents txtInformacoesSubAdquirenciaTEF As System.Windows.Forms.TextBox
    Friend WithEvents lblTlpInformacoesSubAdquirenciaTEF As System.Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons that share a container are mutually exclusive, so the chosen TEF type is
    ''' whichever button in the group is checked.
    ''' </summary>
    Friend WithEvents rbtTipoTEFSitef As System.Windows.Forms.RadioButton
    Friend WithEvents tlpInformacoesSubAdquirenciaTEF As System.Windows.Forms.ToolTip
    Friend WithEvents lblVersaoLeiauteSat As System.Windows.Forms.Label
    Friend WithEvents txtVersaoLeiauteSAT As System.Windows.Forms.TextBox
    Friend WithEvents chkSolicitarEnvioCpfSefaz As System.Windows.Forms.CheckBox
    Friend WithEvents rbtOpcaoBalancaUranoUDC As System.Windows.Forms.RadioButton
    Friend WithEvents rbtTipoTEFAuttarGetnet As System.Windows.Forms.RadioButton
    Friend WithEvents chkSolicitarVendedorAuxiliar As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Discount percentages are read as text, so a blank or non-numeric entry must be handled
    ''' before it is converted to a number.
    ''' </summary>
    Friend WithEvents txtPercentualDescontoFormaPagamentoDinheiro As System.Windows.Forms.TextBox
    Friend WithEvents lblPercentualDescontoFormaPagamentoDinheiro As System.Windows.Forms.Label
    Friend WithEvents txtPercentualDescontoFormaPagamentoCheque As System.Windows.Forms.TextBox
    Friend WithEvents lblPercentualDescontoFormaPagamentoCheque As System.Windows.Forms.Label
    Friend WithEvents rbtTipoTEFLinx As System.Windows.Forms.RadioButton
    Friend WithEvents chkValidarDescontoMaximoPrecoMinimoAdicionarProdutoVenda As System.Windows.Forms.CheckBox
    Friend WithEvents chkSolicitarCpfCnpjConsumidorFinalVenda As CheckBox
    Friend WithEvents rbtOpcaoBalancaElginDP30CK As RadioButton
    Friend WithEvents btnGerarAssinaturaAC As Button
    Friend WithEvents btnAssociarAssinaturaAC As Button

    ''' <summary>
    ''' A class-level Dim is Private, so these four fields are reachable only inside this form.
    ''' Unlike the controls above, they are not designer-placed components.
    ''' </summary>
    Dim modiPDV As MOD_PDV
    Dim modiDB As MOD_DB
    ''' <summary>
    ''' Both strings are Nothing until they are first assigned.
    ''' </summary>
    Dim Mensagem As String
    Dim SQL As String
End Class

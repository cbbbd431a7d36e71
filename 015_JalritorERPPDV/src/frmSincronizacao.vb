' Runs a manual data synchronization with a server and shows how many local records are still
' waiting to be sent. One button receives the data groups chosen by the checkboxes and the other
' sends pending records; both hand the log text box to a MOD_Sincronizacao instance, which writes
' its progress there. The form checks the sales form's manual-sync checkbox on load and unchecks
' it on dispose, so the caller must assign frmVenda before showing it. The pending counts are read
' from local tables when the form loads and again after each send.
Imports Jalritor.Util.Forms

Public Class frmSincronizacao
    Dim modDB As New MOD_DB
    Dim modiPDV As New MOD_PDV
    Dim Mensagem As String
    Public frmVenda As frmVenda
    Public EfetuarRecebimento As Boolean
    Public EfetuarEnvio As Boolean

    Private Sub btnIniciarRecebimento_Click(sender As Object, e As EventArgs) Handles btnIniciarRecebimento.Click
        ' The form stays disabled while the receive call runs and is enabled again once the result
        ' has been checked.
        modiPDV.DesabilitaForm(Me)
        Dim modCID As New MOD_Sincronizacao(txtLog)
        ' The checkboxes choose which groups to receive; the first and last arguments are always
        ' True here.
        Mensagem = modCID.Recebimento(True, chkConfiguradorGeral.Checked, chkEmpresa.Checked, chkBancos.Checked, chkCidades.Checked, chkClientes.Checked, chkFuncionarios.Checked, chkNaturezasOperacao.Checked, chkGrupos.Checked, chkProdutos.Checked, chkCodigosBarra.Checked, chkGrades.Checked, chkEstoques.Checked, chkDetalheLote.Checked, chkPrecos.Checked, chkRegrasPromocoes.Checked, True)
        ' InStr returns the 1-based position of the text, or 0 if it is absent, so any message
        ' containing "Erro" counts as a failure. A successful receive shows no message box.
        If InStr(Mensagem, "Erro") Then MessageBox.Show(Mensagem, "Erro:", MessageBoxButtons.OK, MessageBoxIcon.Error)
        modiPDV.HabilitaForm(Me)
    End Sub

    Private Sub btnEnvio_Click(sender As Object, e As EventArgs) Handles btnEnvio.Click
        modiPDV.DesabilitaForm(Me)
        Dim modCID As New MOD_Sincronizacao(txtLog)
        Mensagem = modCID.Envia(chkApagarEncontradosNoServidor.Checked)
        If InStr(Mensagem, "Erro") Then
            MsgBox(Mensagem, vbCritical + vbOKOnly, "Erro")
        Else
            MsgBox("Envio concluído!", vbExclamation + vbOKOnly, "Envio")
        End If
        ' The counts are refreshed only after sending, so the labels show what is still pending.
        QuantidadePendencias()
        modiPDV.HabilitaForm(Me)
    End Sub

    Private Sub frmSincronizacao_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        ' Clears the flag that Load set on the sales form; this throws if frmVenda was never
        ' assigned.
        Me.frmVenda.chkSincronizandoManual.Checked = False
    End Sub

    Private Sub frmSincronizacao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Activate()
        BackColor = modiPDV.Cor1
        btnEnvio.BackColor = modiPDV.Cor3
        btnIniciarRecebimento.BackColor = modiPDV.Cor3
        Me.frmVenda.chkSincronizandoManual.Checked = True
        QuantidadePendencias()
        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub


    ''' <summary>
    ''' Each count is read through PegaCampo with the column alias the query uses ("Cont" or
    ''' "Count"). The four cash-register labels are filled only when cash closing control is enabled
    ''' and are cleared otherwise.
    ''' </summary>
    Private Sub QuantidadePendencias()
        Dim SQL As String
        SQL = "Select count(cod) as Cont "
        SQL += " From TAB_PreVenda "
        SQL += " Where Integrado = 0 "
        SQL += " And Emitido = 1 "
        If modiPDV.Configuracao.UsarControleEntrega Then
            ' isnull turns a NULL into '', so a sale with no delivery value is not counted as
            ' pending.
            SQL += " And isnull(entregue,'') = 'S' "
        End If
        lblVendasPendentes.Text = modiPDV.PegaCampo("", "Cont", 0, SQL, "Cod") & " Vendas"

        SQL = " SELECT COUNT(Cod) as Cont "
        SQL += " FROM TAB_NotasCanceladas "
        SQL += " WHERE Integrado = 0 "
        lblVendasCanceladasPendentes.Text = modiPDV.PegaCampo("", "Cont", 0, SQL, "Cod") & " Vendas Canceladas"

        If modiPDV.modiCaixa.UsarControleFechamentoCaixa Then
            SQL = " Select Count(Cod) as Count "
            SQL += " From TAB_FinanceiroBancosCaixaFechamento "
            SQL += " Where IntegradoAbertura = 0 "
            lblCaixasPendentes.Text = modiPDV.PegaCampo("", "Count", 0, SQL, "Cod") & " Caixas"

            SQL = " Select Count(l.Cod) as Count "
            SQL += " From TAB_FinanceiroBancosCaixaFechamentoLancamento l "
            SQL += " Where l.Integrado = 0 "
            lblCaixasLancamentosPendentes.Text = modiPDV.PegaCampo("", "Count", 0, SQL, "Cod") & " Lançamentos de Caixa"

            ' The blind-count label is filled only when that option is on and is emptied
            ' otherwise.
            If modiPDV.modiCaixa.ControlaFechamentoCaixaCego Then
                SQL = " Select Count(cc.Cod) as Count "
                SQL += " From TAB_FinanceiroBancosCaixaCego cc "
                SQL += " Where cc.Integrado = 0 "
                lblCaixasCegoPendentes.Text = modiPDV.PegaCampo("", "Count", 0, SQL, "Cod") & " Lançamantos do Fechamento de Caixas"
            Else
                lblCaixasCegoPendentes.Text = String.Empty
            End If

            SQL = " Select Count(Cod) as Count "
            SQL += " From TAB_FinanceiroBancosCaixaFechamento "
            SQL += " Where IntegradoFechamento = 0 "
            ' Only closings whose status is 2 or 3 are counted.
            SQL += " and Status in (2,3) "
            lblCaixasPendentesFechamento.Text = modiPDV.PegaCampo("", "Count", 0, SQL, "Cod") & " Fechamentos de Caixas"
        Else
            LimparCamposHelper.Limpar(Me.lblCaixasPendentes, Me.lblCaixasLancamentosPendentes, Me.lblCaixasCegoPendentes, Me.lblCaixasPendentesFechamento)
        End If


    End Sub

    Private Sub txtLog_TextChanged(sender As Object, e As EventArgs) Handles txtLog.TextChanged
        ' Moving the caret to the end and scrolling keeps the newest log line in view as text is
        ' appended.
        txtLog.SelectionStart = txtLog.Text.Length
        txtLog.ScrollToCaret()
    End Sub

    Private Sub frmSincronizacao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub

    ''' <summary>
    ''' Only Escape is handled, and it closes the form; all other keys are ignored.
    ''' </summary>
    Public Sub Teclado(Tecla As Integer, Alt As Boolean, Control As Boolean, Shift As Boolean)
        Select Case Tecla
            Case Keys.Escape : Me.Close()
        End Select
    End Sub
End Class

' Collects a blind cash count for the open cash register and saves it. On load, the form looks up
' the open register for the configured bank code. It copies that register's keys into labels,
' which then serve as the state the save handler reads back. The user types one amount per payment
' type, and Enter walks a fixed chain: cash, Pix, cheque, credit card, debit card, on-account,
' then the save button. Saving builds an MV_LancamentosCaixaCego from those labels and boxes and
' sends it. The form then closes in every outcome.
Imports Evvavex.Util
Imports Jalritor.Util
Imports Jalritor.Util.Forms
Imports Jalritor.Util.Forms.Menssagens

Public Class frmCaixaCego

    ''' <summary>
    ''' Single helper instance used by load and save for colours, configuration, cash-register
    ''' queries and the error check on the save result.
    ''' </summary>
    Private modiPDV As New MOD_PDV
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmCaixaCego_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.BackColor = modiPDV.Cor1()
            BtnGravar.BackColor = modiPDV.Cor3

            ' Only the first returned row is read. If no row comes back, the labels keep their
            ' designer text, and the save handler later converts that text instead.
            Dim dtCaixaAberto As DataTable = modiPDV.modiCaixa.PesquisaCaixaLancamento(modiPDV.Configuracao.CodBancosCaixaAberto)
            If dtCaixaAberto.Rows.Count > 0 Then
                lblCaixaDescricao.Text = dtCaixaAberto.Rows(0)("Cod").ToString
                lblCodCaixaFechamento.Text = dtCaixaAberto.Rows(0)("Cod")
                lblCodBancos.Text = dtCaixaAberto.Rows(0)("CodBancos")
                lblCodEmpresas.Text = dtCaixaAberto.Rows(0)("CodEmpresas")
                lblCodUsuariosCaixa.Text = dtCaixaAberto.Rows(0)("CodUsuariosCriacao")
                lblBancoDescricao.Text = $"{dtCaixaAberto.Rows(0)("CodBancos")} - {dtCaixaAberto.Rows(0)("DescricaoBancos")}"
                lblUsuarioDescricao.Text = $"{dtCaixaAberto.Rows(0)("CodUsuariosCriacao")} - {dtCaixaAberto.Rows(0)("DescricaoUsuarios")}"
            End If

            Call SetaFocusHelper.Focus(txtValorDinheiro)

        Catch exBD As Menssagens.RegraDeNegocioException
            Call New Menssagens.Notificator().asButtonOK().notification(exBD)
            Call Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only Escape is acted on; every other key passes through unchanged.
    ''' </summary>
    Private Sub Tecla(tecla As KeyEventArgs)
        Select Case tecla.KeyValue
            Case Keys.Escape
                Call Fechar()
        End Select
    End Sub

    Private Sub Fechar()
        ' Cancel lets the caller tell an abandoned count from the OK set after a successful save.
        Me.DialogResult = DialogResult.Cancel
        Call Me.Close()
    End Sub


    Private Sub frmCaixaCego_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Tecla(e)
    End Sub

    Private Sub BtnGravar_Click(sender As Object, e As EventArgs) Handles BtnGravar.Click
        Try

            ' Looks up an existing blind count for the same bank code, so saving again can target
            ' that record rather than creating another.
            Dim dtLancamentoCaixaCego As DataTable = modiPDV.modiCaixa.RetornaCaixaCego(modiPDV.Configuracao.CodBancosCaixaAberto)
            Dim MV_LancamentosCaixaCego As New WS_AlvoLin.MV_LancamentosCaixaCego

            With MV_LancamentosCaixaCego
                ' With a found row whose Cod is 15, Cod is sent as 15; with no rows it is sent as
                ' 0.
                .Cod = If(dtLancamentoCaixaCego.Rows.Count > 0, dtLancamentoCaixaCego.Rows(0)("Cod"), 0)
                ' These four keys come from the labels filled during load, not from a fresh query.
                .CodBancos = Evvavex.Util.ConversorHelper.Int(lblCodBancos.Text)
                .CodUsuarios = Evvavex.Util.ConversorHelper.Int(lblCodUsuariosCaixa.Text)
                .CodFinanceiroBancosCaixaFechamento = Evvavex.Util.ConversorHelper.Int(lblCodCaixaFechamento.Text)
                .CodEmpresas = Evvavex.Util.ConversorHelper.Int(lblCodEmpresas.Text)
                .ValorDinheiro = ConversorHelper.Decimal(txtValorDinheiro.Text)
                .ValorCheque = ConversorHelper.Decimal(txtValorCheque.Text)
                .ValorCartaoCredito = ConversorHelper.Decimal(txtValorCartaoCredito.Text)
                .ValorCartaoDebito = ConversorHelper.Decimal(txtValorCartaoDebito.Text)
                ' Boleto has no input box on the form, so it is always sent as zero.
                .ValorBoleto = 0
                .ValorAPrazo = ConversorHelper.Decimal(txtValorAPrazo.Text)
                .ValorPix = ConversorHelper.Decimal(txtValorPix.Text)
            End With

            ' The save reports through a returned string rather than an exception. A non-empty
            ' VerificaErro result means failure, and the notification then shows the raw returned
            ' string.
            Dim gravado As String = modiPDV.modiCaixa.GravarLancamentoCaixaCego(MV_LancamentosCaixaCego)

            If (modiPDV.VerificaErro(gravado) <> "") Then
                Call New Notificator().asButtonOK.notification(gravado)
            Else
                ' Only this path sets OK, so the caller can treat any other result as not saved.
                Me.DialogResult = DialogResult.OK
            End If

            ' Closes after both success and reported failure, so a failed count must be retyped
            ' from scratch.
            Call Me.Close()
        Catch ex As Exception
            ' Any exception is shown as its message and the form closes without OK.
            Call New Notificator().asButtonOK.notification(ex.Message)
            Call Me.Close()
        End Try
    End Sub

    Private Sub txtValorDinheiro_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorDinheiro.KeyPress
        ' Each amount box passes the next control in the chain to the validator as a decimal
        ' field. On Enter, focus moves first and the typed text is then reformatted in place.
        Call Util.Forms.ValidacoesHelper.ValidaCampo(sender, e, txtValorPix, Util.Forms.TipoDeCampo.DECIMAL, Nothing)
        If (e.KeyChar = Chr(13)) Then
            Call SetaFocusHelper.Focus(txtValorPix)
            Me.txtValorDinheiro.Text = FormatHelper.Valor(txtValorDinheiro.Text, 2, 2)
        End If
    End Sub

    Private Sub txtValorPix_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorPix.KeyPress
        ' Pix hands off to cheque.
        Call Util.Forms.ValidacoesHelper.ValidaCampo(sender, e, txtValorCheque, Util.Forms.TipoDeCampo.DECIMAL, Nothing)
        If (e.KeyChar = Chr(13)) Then
            Call SetaFocusHelper.Focus(txtValorCheque)
            Me.txtValorPix.Text = FormatHelper.Valor(txtValorPix.Text, 2, 2)
        End If
    End Sub

    Private Sub txtValorCheque_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorCheque.KeyPress
        ' Cheque hands off to credit card.
        Call Util.Forms.ValidacoesHelper.ValidaCampo(sender, e, txtValorCartaoCredito, Util.Forms.TipoDeCampo.DECIMAL, Nothing)
        If (e.KeyChar = Chr(13)) Then
            Call SetaFocusHelper.Focus(txtValorCartaoCredito)
            Me.txtValorCheque.Text = FormatHelper.Valor(txtValorCheque.Text, 2, 2)
        End If
    End Sub

    Private Sub txtValorCartaoCredito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorCartaoCredito.KeyPress
        ' Credit card hands off to debit card.
        Call Util.Forms.ValidacoesHelper.ValidaCampo(sender, e, txtValorCartaoDebito, Util.Forms.TipoDeCampo.DECIMAL, Nothing)
        If (e.KeyChar = Chr(13)) Then
            Call SetaFocusHelper.Focus(txtValorCartaoDebito)
            Me.txtValorCartaoCredito.Text = FormatHelper.Valor(txtValorCartaoCredito.Text, 2, 2)
        End If
    End Sub

    Private Sub txtValorCartaoDebito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorCartaoDebito.KeyPress
        ' Debit card hands off to on-account.
        Call Util.Forms.ValidacoesHelper.ValidaCampo(sender, e, txtValorAPrazo, Util.Forms.TipoDeCampo.DECIMAL, Nothing)
        If (e.KeyChar = Chr(13)) Then
            Call SetaFocusHelper.Focus(txtValorAPrazo)
            Me.txtValorCartaoDebito.Text = FormatHelper.Valor(txtValorCartaoDebito.Text, 2, 2)
        End If
    End Sub

    Private Sub txtValorAPrazo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorAPrazo.KeyPress
        ' The last amount box passes the save button, so Enter here lands on it, ready to confirm.
        Call Util.Forms.ValidacoesHelper.ValidaCampo(sender, e, BtnGravar, Util.Forms.TipoDeCampo.DECIMAL, Nothing)
        If (e.KeyChar = Chr(13)) Then
            Call SetaFocusHelper.Focus(BtnGravar)
            Me.txtValorAPrazo.Text = FormatHelper.Valor(txtValorAPrazo.Text, 2, 2)
        End If
    End Sub
End Class

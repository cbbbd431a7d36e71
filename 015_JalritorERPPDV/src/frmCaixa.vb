' Windows Forms screen that runs the point-of-sale cash register session: opening it, adding cash
' (suprimento), withdrawing cash (sangria), closing it and printing the closing report. On load it
' asks modiCaixa whether a register is already open and sets the controls to match. Each action
' follows the same path: a modal value form collects the amount, a modiCaixa call returns a
' result, and VerificaErro decides whether that result is an error to show. The shared state is
' Configuracao.CodBancosCaixaAberto, which is saved and reloaded after every open or close. Fechar
' uses it to tell the caller whether a register is open.
Imports System.Data
Imports Evvavex.Util

Public Class frmCaixa
    ''' <summary>
    ''' Single instance behind colors, the bank combo, permissions and register operations. Its
    ''' Configuracao is changed and saved by several methods, so they all act on one shared copy.
    ''' </summary>
    Dim modiPDV As New MOD_PDV
    ''' <summary>
    ''' Holds the last string returned by a register operation. When VerificaErro gives a non-empty
    ''' result, the string is shown to the operator as the error text.
    ''' </summary>
    Dim mensagem As String = ""


#Region "Carregar"
    ''' <summary>
    ''' Applies colors, fills the bank combo and picks the print mode. It then restores the button
    ''' state from any register already open in the database.
    ''' </summary>
    Private Sub frmCaixa_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Activate()
        Me.BackColor = modiPDV.Cor1
        Me.ShowInTaskbar = True
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Show()
        btnFechar.BackColor = modiPDV.Cor3
        cmbCodBanco.BackColor = modiPDV.Cor5

        ' btnAbrirCaixa
        btnAbrirCaixa.FlatAppearance.BorderColor = Color.FromArgb(57, 181, 74)
        btnAbrirCaixa.BackColor = Color.FromArgb(57, 181, 74)
        btnAbrirCaixa.ForeColor = Color.FromArgb(20, 20, 20)

        ' btnSuprimento
        btnSuprimento.FlatAppearance.BorderColor = Color.FromArgb(144, 202, 249)
        btnSuprimento.BackColor = Color.FromArgb(144, 202, 249)
        btnSuprimento.ForeColor = Color.FromArgb(20, 20, 20)

        ' btnSangria
        btnSangria.FlatAppearance.BorderColor = Color.FromArgb(254, 153, 0)
        btnSangria.BackColor = Color.FromArgb(254, 153, 0)
        btnSangria.ForeColor = Color.FromArgb(20, 20, 20)

        ' btnFecharCaixa
        btnFecharCaixa.FlatAppearance.BorderColor = Color.FromArgb(212, 63, 58)
        btnFecharCaixa.BackColor = Color.FromArgb(212, 63, 58)
        btnFecharCaixa.ForeColor = Color.FromArgb(20, 20, 20)

        ' btnImprimir
        btnImprimir.FlatAppearance.BorderColor = Color.FromArgb(188, 192, 198)
        btnImprimir.BackColor = Color.FromArgb(255, 255, 255)


        ' cmbCodBanco

        modiPDV.CarregaComboBancos(cmbCodBanco, True, True)

        ' The print-mode combo is offered only when the network role is Servidor. Otherwise index
        ' 1 is forced and the combo hidden, so FecharCaixa and Imprimir always pass 1 to
        ' ImprimirFechamentoCaixa.
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            cmbModoImpressao.Visible = True
        Else
            cmbModoImpressao.SelectedIndex = 1
            cmbModoImpressao.Visible = False
        End If

        ' With exactly two entries the first one is preselected. Any other count leaves the choice
        ' to the operator.
        If cmbCodBanco.Items.Count = 2 Then cmbCodBanco.SelectedIndex = 0

        'desabilita todos os botões
        EnabledBotoes(True, True, False, False, False, False)

        ' The state set just above is the "no register open" state. If RetornaCaixaAberto returns
        ' Nothing or zero rows, it stays that way.
        Dim dataTable As DataTable = modiPDV.modiCaixa.RetornaCaixaAberto()

        If dataTable IsNot Nothing Then
            If dataTable.Rows.Count > 0 Then 'Caixa já aberto

                ' An already open register: the combo shows its bank, and its Cod is saved as
                ' CodBancosCaixaAberto. After reloading, Fechar will return OK.
                modiPDV.MostraCombo(cmbCodBanco, dataTable.Rows(0).Item("CodBancos"), True)
                modiPDV.Configuracao.CodBancosCaixaAberto = dataTable.Rows(0).Item("Cod")
                modiPDV.SalvaConfiguracao(modiPDV.Configuracao)
                modiPDV.CarregaConfiguracoes()

                'Se for caixa cego, exigir permissão para fechar
                If modiPDV.modiCaixa.ControlaFechamentoCaixaCego() Then
                    ' In blind-closing mode the print button needs the conference permission. The
                    ' operation buttons are enabled regardless.
                    Dim permitirFechamentoCaixa = ConversorHelper.Bool(modiPDV.VerificaPermissao("PermiteRealizarConferenciaCaixaCego", "B"))
                    EnabledBotoes(False, False, True, True, True, permitirFechamentoCaixa)
                Else
                    EnabledBotoes(False, False, True, True, True, True)
                End If

            End If
        End If


        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Arguments map in order to the bank combo and the open, supply, withdrawal, close and print
    ''' buttons.
    ''' </summary>
    Private Sub EnabledBotoes(Banco As Boolean, AbrirCaixa As Boolean, Suprimento As Boolean, Sangria As Boolean, FecharCaixa As Boolean, Imprimir As Boolean)

        cmbCodBanco.Enabled = Banco
        btnAbrirCaixa.Enabled = AbrirCaixa
        btnSuprimento.Enabled = Suprimento
        btnSangria.Enabled = Sangria
        btnFecharCaixa.Enabled = FecharCaixa
        btnImprimir.Enabled = Imprimir

    End Sub

    Private Sub AbrirCaixa()

        Dim frm As frmCaixaValores = New frmCaixaValores(frmCaixaValores.TipoMovimento.Abertura, "Informe o valor inicial do caixa")
        If frm.ShowDialog = DialogResult.OK Then

            ' The returned string is either an error text or the code of the newly opened
            ' register. The two cases are told apart only by VerificaErro.
            mensagem = modiPDV.modiCaixa.AbrirCaixa(cmbCodBanco.SelectedValue, frm.GetValor())

            If modiPDV.VerificaErro(mensagem) <> "" Then
                ' Opening failed, so the initial "no register" state is restored before the error
                ' is shown.
                EnabledBotoes(True, True, False, False, False, False)
                MessageBox.Show(mensagem, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                ' On success the message itself is the register code, for example "15" becomes 15.
                ' That code is stored so later closing and Fechar see an open register.
                modiPDV.Configuracao.CodBancosCaixaAberto = Convert.ToInt32(modiPDV.RetornaZero(mensagem))
                modiPDV.SalvaConfiguracao(modiPDV.Configuracao)
                modiPDV.CarregaConfiguracoes()

                'Se for caixa cego, exigir permissão para fechar
                If modiPDV.modiCaixa.ControlaFechamentoCaixaCego() Then
                    Dim permitirFechamentoCaixa = ConversorHelper.Bool(modiPDV.VerificaPermissao("PermiteRealizarConferenciaCaixaCego", "B"))
                    EnabledBotoes(False, False, True, True, True, permitirFechamentoCaixa)
                Else
                    EnabledBotoes(False, False, True, True, True, True)
                End If
                MessageBox.Show("Caixa aberto com sucesso!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If

    End Sub

    ''' <summary>
    ''' A supply changes neither the button state nor the configuration. Cancelling the value form
    ''' does nothing.
    ''' </summary>
    Private Sub Suprimento()

        Dim frm As frmCaixaValores = New frmCaixaValores(frmCaixaValores.TipoMovimento.Suprimento, "Informe o valor do suprimento")
        If frm.ShowDialog = DialogResult.OK Then
            mensagem = modiPDV.modiCaixa.Suprimento(frm.GetValor, frm.GetObservacao, frm.GetTipoLancamento)

            If modiPDV.VerificaErro(mensagem) <> "" Then
                MessageBox.Show(mensagem, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Suprimento realizado com sucesso!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If


    End Sub

    Private Sub Sangria()

        Dim frm As frmCaixaValores = New frmCaixaValores(frmCaixaValores.TipoMovimento.Sangria, "Informe o valor da sangria")
        If frm.ShowDialog = DialogResult.OK Then

            '' Pega o modo de impressao da sangria
            Dim modoImpressao As Util.ModoImpressao = 0
            ' The mode starts at 0 and becomes 3 only for the ESC/POS printer model. The branch
            ' below compares it with ModoImpressao.PDF.
            If modiPDV.Configuracao.ModeloImpressora = NF_e.ModeloImpressora_NFCE.ESCPOS Then
                modoImpressao = 3
            End If


            '' Pega quantas vias serão emitidas do parametro geral do sistema
            Dim qtdVias As Integer = Convert.ToInt32(modiPDV.RetornaZero(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "NumeroViasSangria", 1, "", "Cod")))

            ' Sangria returns an Object: a byte array is the printable document, and anything else
            ' is treated as a message through ToString.
            Dim pdfSangria

            If modoImpressao = Util.ModoImpressao.PDF Then
                ' In this branch the copy count from TAB_ConfiguradorGeral is passed to Sangria
                ' itself, and the result is shown once in a ReportViewer.
                pdfSangria = modiPDV.modiCaixa.Sangria(frm.GetValor, frm.GetObservacao, frm.GetTipoLancamento, modoImpressao, qtdVias)

                If Not pdfSangria Is Nothing Then
                    If pdfSangria.GetType() = GetType(Byte()) Then
                        Dim impressao As New Util.Forms.Impressao.ReportViewer()
                        impressao.Gerar(pdfSangria)
                    Else
                        If modiPDV.VerificaErro(pdfSangria.ToString) <> "" Then
                            MessageBox.Show(pdfSangria.ToString, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                    End If
                End If
            Else
                ' Here Sangria is asked for one copy, and this loop prints it qtdVias times. For
                ' example, 2 prints twice, and 0 or less prints nothing.
                pdfSangria = modiPDV.modiCaixa.Sangria(frm.GetValor, frm.GetObservacao, frm.GetTipoLancamento, modoImpressao, 1)
                If Not pdfSangria Is Nothing Then
                    If pdfSangria.GetType() = GetType(Byte()) Then
                        Dim ipd As New Util.Forms.Impressao.ImagePrintDocument(modiPDV.Configuracao.ImpressoraNFCe)
                        For i = 1 To qtdVias
                            ipd.Print(pdfSangria)
                        Next
                    Else
                        ' Only a result that VerificaErro flags stops the flow. A non-error,
                        ' non-byte result falls through to the success message.
                        If modiPDV.VerificaErro(pdfSangria.ToString) <> "" Then
                            MessageBox.Show(pdfSangria.ToString, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                    End If
                End If

            End If


            ' Also reached when Sangria returns Nothing, since only a flagged error returns early.
            MessageBox.Show("Sangria realizado com sucesso!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    Private Sub FecharCaixa()

        'Se for caixa cego, abre form de caixa cego para fechamento com conferência
        If modiPDV.modiCaixa.ControlaFechamentoCaixaCego() Then

            ' In blind mode this method does not call modiCaixa.FecharCaixa. After frmCaixaCego
            ' returns OK it only prints, if permitted, and clears the saved register code.
            Dim frm As New frmCaixaCego()
            If frm.ShowDialog = DialogResult.OK Then

                Dim permiteRealizarConferenciaCaixaCego = ConversorHelper.Bool(modiPDV.VerificaPermissao("PermiteRealizarConferenciaCaixaCego", "B"))
                Dim permiteRealizarImpressaoAposLancamentoCaixaCego = ConversorHelper.Bool(modiPDV.VerificaPermissao("PermiteRealizarImpressaoAposLancamentoCaixaCego", "B"))

                'Se não houver permissão, não exibe a impressão
                If permiteRealizarConferenciaCaixaCego Or permiteRealizarImpressaoAposLancamentoCaixaCego Then
                    ' Printing happens when either permission is held. A Nothing result is skipped
                    ' silently, unlike in Imprimir.
                    Dim pdfFechamentoCaixa = modiPDV.modiCaixa.ImprimirFechamentoCaixa(cmbModoImpressao.SelectedIndex)
                    If Not pdfFechamentoCaixa Is Nothing Then
                        Dim impressao As New Util.Forms.Impressao.ReportViewer()
                        impressao.Gerar(pdfFechamentoCaixa)
                    End If
                End If
                ' Zero marks "no register open": Fechar will then return Cancel, and the controls
                ' go back to the opening state.
                modiPDV.Configuracao.CodBancosCaixaAberto = 0
                modiPDV.SalvaConfiguracao(modiPDV.Configuracao)
                modiPDV.CarregaConfiguracoes()

                'desabilita todos os botões
                EnabledBotoes(True, True, False, False, False, False)

                MessageBox.Show("Lançamento de caixa cego realizado com sucesso!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' Normal mode asks for confirmation before closing. The saved code is cleared only if
            ' FecharCaixa returns no error.
            If MessageBox.Show("Confirma o fechamento do caixa?", "Confirmação", MessageBoxButtons.YesNo) = DialogResult.Yes Then

                mensagem = modiPDV.modiCaixa.FecharCaixa()

                If modiPDV.VerificaErro(mensagem) <> "" Then
                    MessageBox.Show(mensagem, "Erro!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else

                    modiPDV.Configuracao.CodBancosCaixaAberto = 0
                    modiPDV.SalvaConfiguracao(modiPDV.Configuracao)
                    modiPDV.CarregaConfiguracoes()

                    'desabilita todos os botões
                    EnabledBotoes(True, True, False, False, False, False)

                    MessageBox.Show("Caixa fechado com sucesso!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' The caller reads DialogResult: OK means a register remains open (code greater than zero),
    ''' and Cancel means none.
    ''' </summary>
    Private Sub Fechar()

        If modiPDV.Configuracao.CodBancosCaixaAberto > 0 Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If

        Me.Close()

    End Sub

    Private Sub Imprimir()

        ' The same print mode as the closing path is used. A Nothing result is reported as an
        ' unconfigured printer.
        Dim pdfFechamentoCaixa = modiPDV.modiCaixa.ImprimirFechamentoCaixa(cmbModoImpressao.SelectedIndex)

        If pdfFechamentoCaixa Is Nothing Then
            MessageBox.Show("Impressora não configurada, não é possível gerar a impressão!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim impressao As New Util.Forms.Impressao.ReportViewer()
        impressao.Gerar(pdfFechamentoCaixa)

    End Sub

#Region "Botões"
    Private Sub btnAbrirCaixa_Click(sender As Object, e As EventArgs) Handles btnAbrirCaixa.Click
        AbrirCaixa()
    End Sub

    Private Sub btnSuprimento_Click(sender As Object, e As EventArgs) Handles btnSuprimento.Click
        Suprimento()
    End Sub

    Private Sub btnSangria_Click(sender As Object, e As EventArgs) Handles btnSangria.Click
        Sangria()
    End Sub

    Private Sub btnFecharCaixa_Click(sender As Object, e As EventArgs) Handles btnFecharCaixa.Click
        FecharCaixa()
    End Sub

    Private Sub btnImprimir_Click(sender As Object, e As EventArgs) Handles btnImprimir.Click
        Imprimir()
    End Sub

    Private Sub btnFechar_Click(sender As Object, e As EventArgs) Handles btnFechar.Click
        Fechar()
    End Sub
#End Region

#Region "Outros Eventos"

    Private Sub frmCaixa_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Key value 27 is Escape, which closes the form through the same path as the close button.
        If e.KeyValue = 27 Then
            Fechar()
        End If
    End Sub

#End Region

End Class
